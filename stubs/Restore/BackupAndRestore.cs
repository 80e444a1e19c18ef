// Stand-in for the phone suite's backup and restore function (Restore.dll): its settings dialog only
// says what it stands in for.
using System.Drawing;
using System.Windows.Forms;
using PriviZo.Mobile.iPhone;
using PriviZo.Windows.Forms;

namespace PriviZo.Functions.Restore
{
    public class BackupAndRestore
    {
        private readonly iPhoneInterface phone;

        public BackupAndRestore(iPhoneInterface phone, ResourceInterface resource)
        {
            this.phone = phone;
        }

        public void ShowBackupSettingForm()
        {
            Form dialog = new Form { Text = "Auto backup settings", ClientSize = new Size(300, 60) };
            dialog.Controls.Add(new Label { Dock = DockStyle.Fill, Text = "Stand-in for the backup settings of phone " + phone.Serial + "." });
            dialog.Show();
        }
    }
}
