// Stand-in for the phone suite SDK's PriviZo.Windows.Controls: the standard Button and Label with the
// skin properties the designer sets. The skin itself (images, shadows, tool tips) is not drawn.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PriviZo.Windows.Controls
{
    public class ndButton : Button, ISupportInitialize
    {
        public string ndText
        {
            get { return Text; }
            set { Text = value; }
        }

        public bool ndAutoSize { get; set; }
        public bool ndIconHoldPlace { get; set; }
        public Image ndIconImage { get; set; }
        public ContentAlignment ndIconImageAlign { get; set; }
        public bool ndIconMore { get; set; }
        public Image ndImageMouseDown { get; set; }
        public Image ndImageMouseHover { get; set; }
        public Image ndImageMouseLeave { get; set; }
        public bool ndShowToolTipOnButton { get; set; }
        public string ndSplit { get; set; }
        public ContentAlignment ndTextAlign { get; set; }
        public Color ndTextColor { get; set; }
        public Font ndTextFont { get; set; }
        public string ndToolTip { get; set; }
        public Color ndToolTipColor { get; set; }
        public Font ndToolTipFont { get; set; }

        public void BeginInit() { }

        public void EndInit() { }
    }

    public class ndLabel : Label
    {
        public bool ndAutoSize
        {
            get { return AutoSize; }
            set { AutoSize = value; }
        }

        public bool ndHideImage { get; set; }
        public Image ndIconImage { get; set; }
        public ContentAlignment ndIconImageAlign { get; set; }
        public bool ndShadow { get; set; }
    }
}
