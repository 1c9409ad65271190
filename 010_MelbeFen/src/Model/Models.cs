using System;
using System.Collections.Generic;
using System.Windows.Media;

namespace Model
{
    /// <summary>
    /// A row of the explorer list.
    /// </summary>
    public class DirInformation
    {
        public string Name { get; set; }
        public DateTime DateModified { get; set; }
        public string Type { get; set; }
        public long Size { get; set; }
        public ImageSource Icon { get; set; }
        public bool IsSelected1 { get; set; }
    }

    /// <summary>
    /// A line of the status panel and the status-log settings.
    /// </summary>
    public class StatusModel
    {
        public string LogTime { get; set; }
        public string StatusText { get; set; }
        public bool IsStatusLog { get; set; }
        public string StatusLogFileType { get; set; }
    }

    /// <summary>
    /// A report column and whether it is printed.
    /// </summary>
    public class Column
    {
        public Column()
        {
        }

        public Column(string name, bool include)
        {
            Name = name;
            Include = include;
        }

        public string Name { get; set; }
        public bool Include { get; set; }
    }

    /// <summary>
    /// The columns of one report file type ("G2ASystemAlarm", "G2AUserAlarm", "G2O").
    /// </summary>
    public class ColumnData
    {
        public string FileType { get; set; }
        public List<Column> ColumnList { get; set; } = new List<Column>();
    }

    /// <summary>
    /// Values edited in the PDF security dialog.
    /// </summary>
    public class PDFSecuritySettings
    {
        public bool SetSecurityPassword { get; set; }
        public string SecurityPassword { get; set; }
        public bool InsertDigitalSignature { get; set; }
        public string SignaturePath { get; set; }
        public string SignaturePassword { get; set; }
        public string SignatureAlignment { get; set; }
        public string OutputFolderPath { get; set; }
    }

    /// <summary>
    /// Values edited in the logo dialog.
    /// </summary>
    public class LogoSettings
    {
        public bool IsInsertLogo { get; set; }
        public bool IsLogoAlignmentLeft { get; set; }
        public bool IsLogoAlignmentCenter { get; set; }
        public bool IsLogoAlignmentRight { get; set; }
        public string LeftLogoPath { get; set; }
        public string CenterLogoPath { get; set; }
        public string RightLogoPath { get; set; }
        public string OpenFolderLeftPath { get; set; }
        public string OpenFolderCenterPath { get; set; }
        public string OpenFolderRightPath { get; set; }
    }

    /// <summary>
    /// The user management file (CommonUtilityData.UserManagementFile).
    /// </summary>
    public class UserManagement
    {
        public bool EnableUserLogin { get; set; }
        public bool InsertUserNameonPDFReport { get; set; }
        public List<User> Users { get; set; } = new List<User>();
    }

    /// <summary>
    /// A user of the user management file; UserGroup is the group's display text.
    /// </summary>
    public class User
    {
        public Guid UserId { get; set; }
        public string UserName { get; set; }
        public byte[] Password { get; set; }
        public string UserGroup { get; set; }
    }
}
