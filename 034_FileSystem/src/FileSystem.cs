/*
 * Defines two PDF value objects and two delegate types. PDFInteger holds an int and hands
 * comparison, equality and hashing to PDFNumber helpers. PDFDate stores a DateTime as an encoded
 * string: setting it formats and encodes the date, and reading it decodes the string, rebuilds
 * fixed-width text from fixed positions with defaults for missing fields, then parses it exactly.
 */
using System;
using System.Text;
using al = global::Strings.al;

namespace FileSystem {

    public delegate void PDFCallback(PDFOperator _operator);
    public delegate void PDFCanceller();

    #region Parser
    /// <summary>
    /// PDFNormalObject의 숫자(int) 버전
    /// </summary>
    public sealed class PDFInteger : PDFNormalObject<int>, IPDFNumber {
        /// <summary>
        /// 이 클래스의 새 인스턴스를 초기화합니다.
        /// </summary>
        public PDFInteger(int value) {
            base.RawValue = value;
        }
        public override int CompareTo(PDFOriginalObject obj) {
            // Equals and GetHashCode also go to PDFNumber, so a change to one of these three
            // should be checked against the other two.
            return PDFNumber.Compare(this, obj);
        }
        public override bool Equals(object obj) {
            return PDFNumber.Equal(this, obj);
        }
        public override int GetHashCode() {
            return PDFNumber.GetHashCode(this);
        }
        #region IPDFNormalObject<double> 멤버

        public double DoubleValue {
            get { return RawValue; }
        }

        public float FloatValue {
            get { return RawValue; }
        }

        public int IntValue {
            get { return RawValue; }
        }

        /// <summary>
        /// Explicit implementation of the double view; the int widens to double without loss.
        /// </summary>
        double IPDFNormalObject<double>.RawValue {
            get { return RawValue; }
        }
        #endregion
    }

    /// <summary>
    /// 형식이 지정된 날짜
    /// </summary>
    public sealed class PDFDate : PDFString {
        /// <summary>
        /// DateTime 값에서 PDFDate 개체를 가져옵니다. 값이 없으면 null을 반환합니다.
        /// </summary>
        public static PDFDate Get(DateTime? value) {
            if (!value.HasValue) {
                return null;
            }
            return new PDFDate(value.Value);
        }

        /// <summary>
        /// PDFDate 개체를 [D:YYYYMMDDHHmmSSOHH'mm] -> DateTime로 변환합니다.
        /// </summary>
        /// <param name="value">[D:YYYYMMDDHHmmSSOHH'mm]</param>
        /// <returns>DateTime</returns>
        public static DateTime ToDate(String value) {
            StringBuilder date = new StringBuilder();

            // Any exception here, such as a null value or one shorter than six characters, is
            // swallowed, and whatever text was built so far is still parsed below.
            try {
                Int32 length = value.Length;

                date.Append(value.Substring(2, 4));
                // Each later field is read only when the string is long enough. For a length of
                // 10, month and day come from positions 6–9, and hour, minute and second fall back
                // to al.Ғ().
                date.Append(length < 8 ? al.ґ() : value.Substring(6, 2));
                date.Append(length < 10 ? al.ґ() : value.Substring(8, 2));
                date.Append(length < 12 ? al.Ғ() : value.Substring(10, 2));
                date.Append(length < 14 ? al.Ғ() : value.Substring(12, 2));
                date.Append(length < 16 ? al.Ғ() : value.Substring(14, 2));
                // An offset sign that is missing, or equal to al.ғ(), is replaced by al.Җ().
                date.Append(length < 17 || value.Substring(16, 1).Equals(al.ғ()) ? al.Җ() : value.Substring(16, 1));
                date.Append(length < 19 ? al.Ғ() : value.Substring(17, 2));
                // Position 19 is skipped, and the offset minutes are read from positions 20–21.
                date.Append(al.җ()).Append(length < 22 ? al.Ғ() : value.Substring(20, 2));
            }
            catch (Exception) { }

            try {
                return DateTime.ParseExact(date.ToString(), al.џ(), new System.Globalization.CultureInfo(al.Қ()));
            }
            catch (Exception) {
                // A failed parse yields the current local time rather than an error.
                return DateTime.Now;
            }
        }

        private static String Format(DateTime value) {
            return al.Д() + value.ToString(al.џ()).Replace(':', '\'') + al.Ґ();
        }

        /// <summary>
        /// 이 클래스의 새 인스턴스를 초기화합니다.
        /// </summary>
        public PDFDate() { }

        /// <summary>
        /// 이 클래스의 새 인스턴스를 초기화합니다.
        /// </summary>
        public PDFDate(DateTime value) {
            this.Value = value;
        }

        /// <summary>
        /// PDFDate 개체의 날짜를 가져옵니다.
        /// </summary>
        public override Object Value {
            // Decoded and reparsed on every read; nothing is cached.
            get { return PDFDate.ToDate(PDFEncoding.Decode(RawValue)); }
            // A value that is not a DateTime throws InvalidCastException.
            protected set { RawValue = PDFEncoding.Encode(PDFDate.Format((DateTime)value)); }
        }
    }
    #endregion
}
