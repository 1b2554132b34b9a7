/*
 * Declares a filter that yields a where clause for a table name.
 */
namespace TorvoZo.Windows.Forms
{
    public interface IAdvancedFilter
    {
        string GetWhereClause(string objectTableName);
    }
}
