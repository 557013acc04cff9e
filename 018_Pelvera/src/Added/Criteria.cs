// The comparison node of the CAML query model (missing from the first commit), written from its callers (TaskRunnerCore .FileImportSetup
// and .OtherVersion.FileInfo: Criteria.Eq(field, type, value[, utc]), ..., IsNull(field), joined by Operator.And/Or) and from CriteriaType,
// which names its comparisons: <Eq><FieldRef Name='field'/><Value Type='type'>value</Value></Eq>.
using System.Security;
using System.Text;

namespace Pelvera.XPlica.Exporting.Model
{
    public class Criteria : Expression
    {
        private readonly CriteriaType type;
        private readonly string fieldName;
        private readonly string valueType;
        private readonly string value;
        private readonly bool storedAsUtc;

        public Criteria(CriteriaType type, string fieldName, string valueType, string value, bool storedAsUtc)
        {
            this.type = type;
            this.fieldName = fieldName;
            this.valueType = valueType;
            this.value = value;
            this.storedAsUtc = storedAsUtc;
        }

        public CriteriaType Type
        {
            get { return type; }
        }

        public static Criteria Eq(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Eq, fieldName, valueType, value, storedAsUtc);
        public static Criteria Neq(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Neq, fieldName, valueType, value, storedAsUtc);
        public static Criteria Gt(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Gt, fieldName, valueType, value, storedAsUtc);
        public static Criteria Geq(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Geq, fieldName, valueType, value, storedAsUtc);
        public static Criteria Lt(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Lt, fieldName, valueType, value, storedAsUtc);
        public static Criteria Leq(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Leq, fieldName, valueType, value, storedAsUtc);
        public static Criteria BeginsWith(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.BeginsWith, fieldName, valueType, value, storedAsUtc);
        public static Criteria Contains(string fieldName, string valueType, string value, bool storedAsUtc = false) => new Criteria(CriteriaType.Contains, fieldName, valueType, value, storedAsUtc);
        public static Criteria IsNull(string fieldName) => new Criteria(CriteriaType.IsNull, fieldName, null, null, false);
        public static Criteria IsNotNull(string fieldName) => new Criteria(CriteriaType.IsNotNull, fieldName, null, null, false);

        public override string GetCAML()
        {
            StringBuilder caml = new StringBuilder();
            caml.Append('<').Append(type).Append('>');
            caml.Append("<FieldRef Name='").Append(SecurityElement.Escape(fieldName)).Append("'/>");
            if (type != CriteriaType.IsNull && type != CriteriaType.IsNotNull)
            {
                caml.Append("<Value Type='").Append(SecurityElement.Escape(valueType)).Append('\'');
                if (storedAsUtc)
                {
                    caml.Append(" StorageTZ='TRUE'");
                }
                caml.Append('>').Append(SecurityElement.Escape(value)).Append("</Value>");
            }
            caml.Append("</").Append(type).Append('>');
            return caml.ToString();
        }
    }
}
