// Stand-in for the phone suite's call-show updater (CallShow.dll), whose update server can't be had
// here: the form says so, and UpdateNow closes it and reports that nothing was updated.
using System.Drawing;
using System.Windows.Forms;
using PriviZo.Mobile.iPhone;
using PriviZo.Windows.Forms;

namespace PriviZo.Functions.CallShow
{
    public class CallShowUpdateManager : Form
    {
        private static CallShowUpdateManager instance;

        private CallShowUpdateManager()
        {
            Text = "Call show update";
            ClientSize = new Size(300, 60);
            Controls.Add(new Label { Dock = DockStyle.Fill, Text = "Stand-in for the call-show updater: no update server here." });
        }

        // One form per process.
        public static CallShowUpdateManager GetInstance(iPhoneInterface phone, ResourceInterface resource)
        {
            if (instance == null || instance.IsDisposed) instance = new CallShowUpdateManager();
            return instance;
        }

        public bool UpdateNow()
        {
            Close();
            return false;
        }
    }
}
