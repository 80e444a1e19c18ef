// Stand-in for the phone suite's news function (RssNews.dll): there is no news feed to check here,
// and its settings dialog only says what it stands in for.
using System.Drawing;
using System.Windows.Forms;
using PriviZo.Mobile.iPhone;
using PriviZo.Windows.Forms;

namespace PriviZo.Functions.RssNews
{
    public class RssNews_Entry
    {
        public RssNews_Entry(iPhoneInterface phone, ResourceInterface resource)
        {
        }

        // The suite checks its news feeds here; no feed can be reached.
        public void BeginCheck()
        {
        }

        public void ShowRssSetting()
        {
            Form dialog = new Form { Text = "News update settings", ClientSize = new Size(300, 60) };
            dialog.Controls.Add(new Label { Dock = DockStyle.Fill, Text = "Stand-in for the news update settings." });
            dialog.Show();
        }
    }
}
