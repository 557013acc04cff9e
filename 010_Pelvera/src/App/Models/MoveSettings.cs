/*
 * Maps one move rule onto a single-row DataTable: the internal constructor defines five
 * attribute-mapped columns, and each property reads or writes one cell of the base class's Row.
 * Getters check HasRow and return a fixed default when there is no row or the cell holds DBNull,
 * so reading never creates a row. Setters call EnsureRow first, then set CurrentColumn and write
 * the cell.
 */
using System;
using System.Data;
using System.Runtime.CompilerServices;
using ExportContracts;
using Resources;

namespace App.Models
{
    public partial class MoveSettings : SettingsRecord
    {
        /// <summary>
        /// Column keys come from Messages, and each accessor calls the same method again for its
        /// key. The column types set here decide what the getters' casts unbox to.
        /// </summary>
        internal MoveSettings()
        {
            SettingsTable = new DataTable(Messages.cwm());
            SettingsTable.Columns.Add(new DataColumn(Messages.cwl(), typeof(System.String), "", MappingType.Attribute));
            // Typed as MoveOptions so the MoveMode getter can unbox the cell directly with a cast.
            SettingsTable.Columns.Add(new DataColumn(Messages.cwk(), typeof(MoveSettings.MoveOptions), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.cwj(), typeof(System.Boolean), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.cwi(), typeof(System.Boolean), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.cwh(), typeof(System.Boolean), "", MappingType.Attribute));

        }
        /// <summary>
        /// Returns the backing table itself, so callers see and can change the same rows the
        /// properties use.
        /// </summary>
        public DataTable Table { get { return SettingsTable; } }
        public System.String Name
        {
            get
            {
                if (base.HasRow())
                {

                    // CurrentColumn is shared by every accessor, so each one sets its own key just before
                    // indexing the row.
                    CurrentColumn = Messages.cwl();

                    // A DBNull cell means the name was cleared; it reads back as
                    // AppPaths.GetMoveRuleDefault(), the same value returned when no row exists.
                    if (DBNull.Value.Equals(Row[CurrentColumn]))
                    {
                        return AppPaths.GetMoveRuleDefault();
                    }
                    else
                    {
                        return Row[CurrentColumn].ToString(); // Name
                    }

                }
                else
                {
                    return AppPaths.GetMoveRuleDefault();
                }
            }
            set
            {
                // Setting creates the row if needed; getters never do, so an untouched object
                // keeps reporting defaults.
                base.EnsureRow();

                CurrentColumn = Messages.cwl();


                // An empty name is stored as DBNull, so setting "" and reading it back yields the
                // default rather than an empty string.
                if (value == "")
                {
                    Row[CurrentColumn] = DBNull.Value;
                }
                else
                {
                    Row[CurrentColumn] = value;
                }


            }
        }
        public MoveSettings.MoveOptions MoveMode
        {
            get
            {
                if (base.HasRow())
                {

                    CurrentColumn = Messages.cwk();

                    if (DBNull.Value.Equals(Row[CurrentColumn]))
                    {
                        return MoveOptions.DoNotMove;
                    }
                    else
                    {
                        // Unboxes the stored enum; this relies on the column being typed
                        // MoveOptions.
                        return (MoveSettings.MoveOptions)(Row[CurrentColumn]); // MoveMode
                    }

                }
                else
                {
                    return MoveOptions.DoNotMove;
                }
            }
            set
            {
                base.EnsureRow();

                CurrentColumn = Messages.cwk();


                // A zero value is stored as DBNull, which the getter maps to DoNotMove, so any
                // zero-valued option reads back as DoNotMove.
                if (value == 0)
                {
                    Row[CurrentColumn] = DBNull.Value;
                }
                else
                {
                    Row[CurrentColumn] = value;
                }


            }
        }
        public System.Boolean Enabled
        {
            get
            {
                if (base.HasRow())
                {

                    CurrentColumn = Messages.cwj();

                    if (DBNull.Value.Equals(Row[CurrentColumn]))
                    {
                        // An unset flag defaults to true, unlike MoveMode, which defaults to
                        // DoNotMove.
                        return true;
                    }
                    else
                    {
                        return (System.Boolean)(Row[CurrentColumn]); // Enabled
                    }

                }
                else
                {
                    return true;
                }
            }
            set
            {
                base.EnsureRow();

                CurrentColumn = Messages.cwj();

                // Both branches store the value itself; false has to be written rather than
                // cleared to DBNull, because an empty cell reads back as true.
                if (value == false)
                {
                    Row[CurrentColumn] = value;
                }
                else
                {
                    Row[CurrentColumn] = value;
                }
            }
        }
        public System.Boolean ShowPrompt
        {
            get
            {
                if (base.HasRow())
                {

                    CurrentColumn = Messages.cwi();

                    if (DBNull.Value.Equals(Row[CurrentColumn]))
                    {
                        // ShowPrompt also defaults to true when the cell is empty or no row
                        // exists.
                        return true;
                    }
                    else
                    {
                        return (System.Boolean)(Row[CurrentColumn]); // ShowPrompt
                    }

                }
                else
                {
                    return true;
                }
            }
            set
            {
                base.EnsureRow();

                CurrentColumn = Messages.cwi();

                // As with Enabled, false is stored explicitly so it survives a read instead of
                // turning into the true default.
                if (value == false)
                {
                    Row[CurrentColumn] = value;
                }
                else
                {
                    Row[CurrentColumn] = value;
                }
            }
        }
        public System.Boolean ExtraOption
        {
            get
            {
                if (base.HasRow())
                {

                    CurrentColumn = Messages.cwh();

                    if (DBNull.Value.Equals(Row[CurrentColumn]))
                    {
                        // ExtraOption likewise reads as true for an empty cell or a missing row.
                        return true;
                    }
                    else
                    {
                        return (System.Boolean)(Row[CurrentColumn]); // ExtraOption
                    }

                }
                else
                {
                    return true;
                }
            }
            set
            {
                base.EnsureRow();

                CurrentColumn = Messages.cwh();

                // False is written as a real value; clearing it would make the getter report true.
                if (value == false)
                {
                    Row[CurrentColumn] = value;
                }
                else
                {
                    Row[CurrentColumn] = value;
                }
            }
        }
    }
}
