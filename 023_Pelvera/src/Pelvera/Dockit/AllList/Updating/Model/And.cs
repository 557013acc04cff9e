/*
 * Operator subclass for AND: both constructors defer to the base, and OpName supplies the
 * localized AND label from resources.
 */
using Pelvera.Dockit.AllList.Updating.Properties;
using System.Collections.Generic;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    public class And : Operator
    {
        public And() : base() { }
        public And(IEnumerable<Expression> expressions) : base(expressions) { }
        protected override string OpName { get { return Resources.QueryBuilder_AndLogicalOp; } }
    }
}
