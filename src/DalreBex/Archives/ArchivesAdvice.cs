namespace DalreBex.Archives
{
    public class ArchivesAdvice
    {
        /// <summary>
        /// True where the user may give advice on the archive under the field set.
        /// </summary>
        public static bool HasAdviceRights(string fieldSet, string archivesID, string userCode)
        {
            return Data.Database.Query(
                "SELECT 1 FROM AdviceRights WHERE FieldSet = @fieldSet AND ArchivesID = @id AND UserCode = @user",
                "@fieldSet", fieldSet, "@id", archivesID, "@user", userCode).Rows.Count > 0;
        }
    }
}
