// The CAML query model in the namespace the engine names it (TaskRunnerCore.TaxonomyAndReferenceQuery/.CamlCriteriaAndItemInfo: Model.Criteria, Model.Expression,
// Criteria.Eq…, Operator.And/Or; Model/And.cs and Or.cs derive from this Operator), handed on to 018's CAML nodes
// (Pelvera.XPlica.Exporting.Model), which write the query text.
using System.Collections.Generic;
using X = Pelvera.XPlica.Exporting.Model;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    public abstract class Expression
    {
        /// <summary>The node as CAML query text.</summary>
        public abstract string GetCAML();

        public override string ToString()
        {
            return GetCAML();
        }

        /// <summary>This node as one of 018's nodes, so that 018's operators can join it.</summary>
        internal X.Expression AsNode()
        {
            return new Node(this);
        }

        private sealed class Node : X.Expression
        {
            private readonly Expression expression;

            internal Node(Expression expression)
            {
                this.expression = expression;
            }

            public override string GetCAML()
            {
                return expression.GetCAML();
            }
        }
    }

    /// <summary>One comparison of a field with a value.</summary>
    public class Criteria : Expression
    {
        private readonly X.Criteria criteria;

        private Criteria(X.Criteria criteria)
        {
            this.criteria = criteria;
        }

        public static Criteria Eq(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Eq(fieldName, valueType, value)); }
        public static Criteria Neq(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Neq(fieldName, valueType, value)); }
        public static Criteria Gt(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Gt(fieldName, valueType, value)); }
        public static Criteria Geq(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Geq(fieldName, valueType, value)); }
        public static Criteria Lt(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Lt(fieldName, valueType, value)); }
        public static Criteria Leq(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Leq(fieldName, valueType, value)); }
        public static Criteria BeginsWith(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.BeginsWith(fieldName, valueType, value)); }
        public static Criteria Contains(string fieldName, string valueType, string value) { return new Criteria(X.Criteria.Contains(fieldName, valueType, value)); }
        public static Criteria IsNull(string fieldName) { return new Criteria(X.Criteria.IsNull(fieldName)); }
        public static Criteria IsNotNull(string fieldName) { return new Criteria(X.Criteria.IsNotNull(fieldName)); }

        public override string GetCAML()
        {
            return criteria.GetCAML();
        }
    }

    /// <summary>Joins its conditions under the element that OpName names.</summary>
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

        /// <summary>The CAML element of this operator.</summary>
        protected abstract string OpName { get; }

        public static Expression And(Expression left, Expression right)
        {
            return new Joined(new X.And(new[] { left.AsNode(), right.AsNode() }));
        }

        public static Expression Or(Expression left, Expression right)
        {
            return new Joined(new X.Or(new[] { left.AsNode(), right.AsNode() }));
        }

        public override string GetCAML()
        {
            return new Joined(new Named(OpName, conditions.ConvertAll(c => c.AsNode()))).GetCAML();
        }

        /// <summary>018's operator node with this operator's element name.</summary>
        private sealed class Named : X.Operator
        {
            private readonly string opName;

            internal Named(string opName, IEnumerable<X.Expression> conditions) : base(conditions)
            {
                this.opName = opName;
            }

            protected override string OpName
            {
                get { return opName; }
            }
        }

        /// <summary>A node that 018's operators made.</summary>
        private sealed class Joined : Expression
        {
            private readonly X.Expression node;

            internal Joined(X.Expression node)
            {
                this.node = node;
            }

            public override string GetCAML()
            {
                return node.GetCAML();
            }
        }
    }
}
