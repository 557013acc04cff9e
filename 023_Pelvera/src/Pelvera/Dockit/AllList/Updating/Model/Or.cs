/*
 * Operator subclass for OR: constructors pass through to the base, and OpName returns the
 * localized OR label.
 */
using Pelvera.Dockit.AllList.Updating.Properties;
using System.Collections.Generic;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    public class Or : Operator
    {
        public Or() : base() { }

        public Or(IEnumerable<Expression> expressions)
            : base(expressions)
        { }

        protected override string OpName { get { return Resources.QueryBuilder_OrLogicalOp; } }
    }
}
