// Base classes of the CAML query nodes (missing from the first commit), written from And and Or: an operator node joins its
// conditions under the element that its OpName names; CAML's And and Or take two conditions each, so more are nested.
using System.Collections.Generic;
using System.Text;

namespace Pelvera.XPlica.Exporting.Model
{
    public abstract class Expression
    {
        /// <summary>The node as CAML query text.</summary>
        public abstract string GetCAML();

        public override string ToString()
        {
            return GetCAML();
        }
    }

    public abstract class Operator : Expression
    {
        private readonly List<Expression> conditions = new List<Expression>();

        protected Operator()
        {
        }

        protected Operator(IEnumerable<Expression> conditions)
        {
            if (conditions != null)
            {
                foreach (Expression condition in conditions)
                {
                    if (condition != null)
                    {
                        this.conditions.Add(condition);
                    }
                }
            }
        }

        /// <summary>Both conditions under an And node (the callers' Operator.And(left, right)).</summary>
        public static Expression And(Expression left, Expression right)
        {
            return new And(new[] { left, right });
        }

        /// <summary>Both conditions under an Or node.</summary>
        public static Expression Or(Expression left, Expression right)
        {
            return new Or(new[] { left, right });
        }

        /// <summary>The CAML element of this operator.</summary>
        protected abstract string OpName { get; }

        public List<Expression> Conditions
        {
            get { return conditions; }
        }

        public override string GetCAML()
        {
            if (conditions.Count == 0)
            {
                return string.Empty;
            }
            return Join(0);
        }

        private string Join(int index)
        {
            if (index == conditions.Count - 1)
            {
                return conditions[index].GetCAML();
            }
            StringBuilder caml = new StringBuilder();
            caml.Append('<').Append(OpName).Append('>');
            caml.Append(conditions[index].GetCAML());
            caml.Append(Join(index + 1));
            caml.Append("</").Append(OpName).Append('>');
            return caml.ToString();
        }
    }
}
