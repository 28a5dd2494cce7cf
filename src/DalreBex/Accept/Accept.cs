using System.Data;

namespace DalreBex.Accept
{
    public class Accept
    {
        /// <summary>
        /// The fields that a field set shows: rows of FieldName and FieldCode, in their order.
        /// </summary>
        public static DataTable getShowField(string fieldSet)
        {
            return Data.Database.Query(
                "SELECT FieldName, FieldCode FROM ShowField WHERE FieldSet = @fieldSet ORDER BY SortOrder",
                "@fieldSet", fieldSet);
        }
    }
}
