// Stand-in for the CRM 4.0 SDK (Microsoft.Crm.Sdk.Query): the query types that the connector
// builds.
using System.Collections.Generic;

namespace Microsoft.Crm.Sdk.Query
{
    public abstract class ColumnSetBase
    {
    }

    public class AllColumns : ColumnSetBase
    {
    }

    public class ColumnSet : ColumnSetBase
    {
        public string EntityName;
        public List<string> Attributes = new List<string>();

        public void AddColumns(params string[] columns)
        {
            Attributes.AddRange(columns);
        }
    }

    public enum LogicalOperator
    {
        And,
        Or
    }

    public enum ConditionOperator
    {
        /// <summary>
        /// Only Equal and Like are defined, out of the SDK's many condition operators.
        /// </summary>
        Equal,
        Like
    }

    public class ConditionExpression
    {
        public string AttributeName;
        public ConditionOperator Operator;
        public object[] Values;

        public ConditionExpression(string attributeName, ConditionOperator conditionOperator, object value)
        {
            AttributeName = attributeName;
            Operator = conditionOperator;
            Values = new[] { value };
        }
    }

    public class FilterExpression
    {
        public LogicalOperator FilterOperator;
        public List<ConditionExpression> Conditions = new List<ConditionExpression>();

        public void AddCondition(ConditionExpression condition)
        {
            Conditions.Add(condition);
        }
    }

    public abstract class QueryBase
    {
        public string EntityName;
        public ColumnSetBase ColumnSet;
    }

    public class QueryExpression : QueryBase
    {
        /// <summary>
        /// Only the filter is kept here, with none of the paging, ordering or linked entities of
        /// the SDK's QueryExpression.
        /// </summary>
        public FilterExpression Criteria;
    }
}
