namespace App.Models {
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public class SettingEntry : ExportContracts.SettingsRecord {
        internal SettingEntry() {
            this.SettingsTable = new System.Data.DataTable(Resources.Messages.dew());
            this.SettingsTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.dev(), typeof(string), global::System.String.Empty, System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.deu(), typeof(string), global::System.String.Empty, System.Data.MappingType.Attribute));
        }
        
        /// <summary>
        ///The managed table.
        ///</summary>
        public System.Data.DataTable Table {
            get {
                return this.SettingsTable;
            }
        }
        
        public string Key {
            get {
                if ((this.HasRow() == false)) {
                    return global::System.String.Empty;
                }
                else {
                    CurrentColumn = Resources.Messages.dev();
                    if ((global::System.DBNull.Value.Equals(this.Row[CurrentColumn]) == true)) {
                        return global::System.String.Empty;
                    }
                    else {
                        return this.Row[CurrentColumn].ToString();
                    }
                }
            }
            set {
                this.EnsureRow();
                CurrentColumn = Resources.Messages.dev();
                if ((global::System.String.Empty.Equals(value) == true)) {
                    this.Row[CurrentColumn] = global::System.DBNull.Value;
                }
                else {
                    this.Row[CurrentColumn] = value;
                }
            }
        }
        
        public string Value {
            get {
                if ((this.HasRow() == false)) {
                    return global::System.String.Empty;
                }
                else {
                    CurrentColumn = Resources.Messages.deu();
                    if ((global::System.DBNull.Value.Equals(this.Row[CurrentColumn]) == true)) {
                        return global::System.String.Empty;
                    }
                    else {
                        return this.Row[CurrentColumn].ToString();
                    }
                }
            }
            set {
                this.EnsureRow();
                CurrentColumn = Resources.Messages.deu();
                if ((global::System.String.Empty.Equals(value) == true)) {
                    this.Row[CurrentColumn] = global::System.DBNull.Value;
                }
                else {
                    this.Row[CurrentColumn] = value;
                }
            }
        }
    }

    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public class ConfigOptions : ExportContracts.SettingsRecord {
        private ExtraData extras;

        internal ConfigOptions() {
            this.SettingsTable = new System.Data.DataTable(Resources.Messages.det());
            this.SettingsTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czv(), typeof(bool), global::System.String.Empty, System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czu(), typeof(bool), global::System.String.Empty, System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.des(), typeof(bool), global::System.String.Empty, System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.der(), typeof(int), global::System.String.Empty, System.Data.MappingType.Attribute));
            this.extras = new ExtraData();
        }
        
        /// <summary>
        ///The managed table.
        ///</summary>
        internal System.Data.DataTable Table {
            get {
                return this.SettingsTable;
            }
        }

        public ExtraData Extras {
            get {
                return this.extras;
            }
        }
        
        public bool IsEnabled {
            get {
                if ((this.HasRow() == false)) {
                    return true;
                }
                else {
                    CurrentColumn = Resources.Messages.des();
                    if ((global::System.DBNull.Value.Equals(this.Row[CurrentColumn]) == true)) {
                        return true;
                    }
                    else {
                        return ((bool)(this.Row[CurrentColumn]));
                    }
                }
            }
            set {
                this.EnsureRow();
                CurrentColumn = Resources.Messages.des();
                if ((value == false)) {
                    this.Row[CurrentColumn] = value;
                }
                else {
                    this.Row[CurrentColumn] = value;
                }
            }
        }
        
        public int Level {
            get {
                if ((this.HasRow() == false)) {
                    return 1;
                }
                else {
                    CurrentColumn = Resources.Messages.der();
                    if ((global::System.DBNull.Value.Equals(this.Row[CurrentColumn]) == true)) {
                        return 1;
                    }
                    else {
                        return ((int)(this.Row[CurrentColumn]));
                    }
                }
            }
            set {
                this.EnsureRow();
                CurrentColumn = Resources.Messages.der();
                if ((value == 1)) {
                    this.Row[CurrentColumn] = value;
                }
                else {
                    this.Row[CurrentColumn] = value;
                }
            }
        }

        public bool IsVisible {
            get {
                if ((this.HasRow() == false)) {
                    return false;
                }
                else {
                    CurrentColumn = Resources.Messages.czv();
                    if ((global::System.DBNull.Value.Equals(this.Row[CurrentColumn]) == true)) {
                        return false;
                    }
                    else {
                        return ((bool)(this.Row[CurrentColumn]));
                    }
                }
            }
            set {
                this.EnsureRow();
                CurrentColumn = Resources.Messages.czv();
                if ((value == false)) {
                    this.Row[CurrentColumn] = value;
                }
                else {
                    this.Row[CurrentColumn] = value;
                }
            }
        }
        
        public bool IsActive {
            get {
                if ((this.HasRow() == false)) {
                    return true;
                }
                else {
                    CurrentColumn = Resources.Messages.czu();
                    if ((global::System.DBNull.Value.Equals(this.Row[CurrentColumn]) == true)) {
                        return true;
                    }
                    else {
                        return ((bool)(this.Row[CurrentColumn]));
                    }
                }
            }
            set {
                this.EnsureRow();
                CurrentColumn = Resources.Messages.czu();
                if ((value == false)) {
                    this.Row[CurrentColumn] = value;
                }
                else {
                    this.Row[CurrentColumn] = value;
                }
            }
        }
    }
}
