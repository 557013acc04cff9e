/*
 * Stores one site connection setting as a row of a DataTable, with a string identifier, a custom
 * value, three flags and two enum options. Each cell is read and written through the base class's
 * row helpers, with the same ColumnName-then-Row pattern as the column mapping settings.
 * QuotedExpression derives a read-only expression from the UseDefault flag and the custom value.
 */
using System;
using System.Data;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Export.Data
{
	public class SiteConnectionSettings:Contracts.EditableRowBase
	{
		
		internal SiteConnectionSettings() : base()
		{
			// Unlike the column mapping table, this schema has no id column, and this constructor
			// sets no primary key.
			this.Table = new DataTable(ImportMessages.SiteConnectionTable());
			this.Table.Columns.Add(new DataColumn(ImportMessages.IdentifierColumn(), typeof(string), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.UseDefaultColumn(), typeof(bool), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.CustomValueColumn(), typeof(string), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.IsRequiredColumn(), typeof(bool), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.IsEnabledColumn(), typeof(bool), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.IdentityProviderColumn(), typeof(StsProvider), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.AuthenticationModeColumn(), typeof(SPAuthenticationMode), "", MappingType.Attribute));
		}
		
		internal DataTable SchemaTable
		{
			get
			{
				return this.Table;
			}
		}
		
		public string Identifier
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.IdentifierColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return this.Row[this.ColumnName].ToString();
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.IdentifierColumn();
				if (value == "")
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		/// <summary>
		/// The expression is chosen in order. No row, an empty UseDefault cell or a true flag all
		/// give ImportMessages.DefaultExpression. Otherwise, a non-empty custom value is passed
		/// through StringFormat.Quotes and wrapped in the prefix and suffix. Otherwise, the result
		/// is an empty string. For example, with UseDefault false and CustomValue "abc", the result
		/// is the prefix, then the quoted form of "abc", then the suffix.
		/// </summary>
		public string QuotedExpression
		{
			get
			{
				if (!base.HasRow())
				{
					return ImportMessages.DefaultExpression();
				}
				this.ColumnName = ImportMessages.UseDefaultColumn();
				// Reads the flag cell directly with the same rule as the UseDefault property,
				// where DBNull counts as true.
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]) || System.Convert.ToBoolean(this.Row[this.ColumnName]))
				{
					return ImportMessages.DefaultExpression();
				}
				// Reading CustomValue reassigns the shared ColumnName. This does not disturb the
				// check above, because the flag has already been read.
				string customValue = this.CustomValue;
				if (customValue != "")
				{
					return ImportMessages.ExpressionPrefix() + StringFormat.Quotes(customValue) + ImportMessages.ExpressionSuffix();
				}
				return "";
			}
		}
		
		public bool UseDefault
		{
			get
			{
				// UseDefault is the only flag here that reads as true when there is no row or the
				// cell is empty. IsEnabled and IsRequired read as false in those cases.
				if (!base.HasRow())
				{
					return true;
				}
				this.ColumnName = ImportMessages.UseDefaultColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return true;
				}
				return System.Convert.ToBoolean(this.Row[this.ColumnName]);
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.UseDefaultColumn();
				// The flag is stored as given, including true, instead of being cleared to DBNull.
				this.Row[this.ColumnName] = value;
			}
		}
		
		public bool IsEnabled
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.ColumnName = ImportMessages.IsEnabledColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return false;
				}
				return System.Convert.ToBoolean(this.Row[this.ColumnName]);
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.IsEnabledColumn();
				this.Row[this.ColumnName] = value;
			}
		}
		
		public string CustomValue
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.CustomValueColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return this.Row[this.ColumnName].ToString();
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.CustomValueColumn();
				// An empty string is stored as DBNull. When UseDefault is false, QuotedExpression
				// then sees an empty custom value and returns an empty string.
				if (value == "")
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public bool IsRequired
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.ColumnName = ImportMessages.IsRequiredColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return false;
				}
				return System.Convert.ToBoolean(this.Row[this.ColumnName]);
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.IsRequiredColumn();
				this.Row[this.ColumnName] = value;
			}
		}
		
		public StsProvider IdentityProvider
		{
			get
			{
				if (!base.HasRow())
				{
					return default(StsProvider);
				}
				this.ColumnName = ImportMessages.IdentityProviderColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return default(StsProvider);
				}
				return (StsProvider) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.IdentityProviderColumn();
				// The enum's default value is stored as DBNull and read back as the same default,
				// so unset and default cannot be told apart.
				if (value == default(StsProvider))
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public SPAuthenticationMode AuthenticationMode
		{
			get
			{
				if (!base.HasRow())
				{
					return default(SPAuthenticationMode);
				}
				this.ColumnName = ImportMessages.AuthenticationModeColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return default(SPAuthenticationMode);
				}
				return (SPAuthenticationMode) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.AuthenticationModeColumn();
				// Same rule as IdentityProvider: the default mode is kept as DBNull.
				if (value == default(SPAuthenticationMode))
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
	}
	
}
