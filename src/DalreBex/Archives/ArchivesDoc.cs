using System.Data;

namespace DalreBex.Archives
{
    public class ArchivesDoc
    {
        /// <summary>
        /// The archive's header: one row, or none where there is no such archive.
        /// </summary>
        public static DataTable getArchivesInfo(string archivesID)
        {
            return Data.Database.Query(
                "SELECT TypeName, ArchivesType, UserName, DeptName, SecretName, ExigenceName, ArchivesTitle, ArchivesWH, ArchivesBH, SubDate, FileName, ArchivesZsdw, " +
                "Field0, Field1, Field2, Field3, Field4, Field5, Field6, Field7, Field8, Field9 FROM Archives WHERE ArchivesID = @id",
                "@id", archivesID);
        }
    }
}
