using System;
using System.Collections.ObjectModel;
using Utilities;

namespace Model.Configuration
{
    /// <summary>
    /// The users and the logged-in user while the tool runs.
    /// </summary>
    public static class ToolUserSettingData
    {
        public static UserMgt UserMgt { get; set; } = new UserMgt();
        public static UserGroup LoggedInuserrole { get; set; } = UserGroup.None;
        public static string LoggedInUsername { get; set; } = string.Empty;
    }

    public class UserMgt
    {
        public bool EnableUserLogin { get; set; }
        public bool InsertUsernameonPDFReport { get; set; }
        public ObservableCollection<Users> Users { get; set; } = new ObservableCollection<Users>();
    }

    /// <summary>
    /// A user; UserGroup is the group's display text ("Admin" or its translation).
    /// </summary>
    public class Users
    {
        public Guid UserId { get; set; }
        public string UserName { get; set; }
        public byte[] Password { get; set; }
        public string UserGroup { get; set; }
    }
}
