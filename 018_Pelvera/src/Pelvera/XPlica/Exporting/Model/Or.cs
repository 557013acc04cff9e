/*
 * An Operator subclass that passes its optional Expression conditions to the base constructor and
 * supplies only OpName, taken from br.vu().
 */
using System;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.Model
{
    public class Or : Operator
    {
        public Or() { }
        public Or(System.Collections.Generic.IEnumerable<Expression> conditions)
            : base(conditions)
        { }

        protected override String OpName
        {
            get { return br.vu(); }
        }
    }
}
