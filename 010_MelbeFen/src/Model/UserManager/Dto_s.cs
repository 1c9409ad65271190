using System;
using System.Collections.ObjectModel;

namespace Model.UserManager.Dto_s
{
    /// <summary>
    /// A row of the user management grid.
    /// </summary>
    public class Users
    {
        public Guid UserId { get; set; }
        public string UserName { get; set; }
        public byte[] Password { get; set; }
        public string UserGroup { get; set; }
        public bool IsChecked { get; set; }
    }

    /// <summary>
    /// The switches of the user management dialog.
    /// </summary>
    public class UserManagement
    {
        public bool EnableUserLogin { get; set; }
        public bool InsertUserNameonPDFReport { get; set; }
        public ObservableCollection<Users> Users { get; set; } = new ObservableCollection<Users>();
    }
}
