// Stand-in for the phone suite's host program: it does the host's part for the settings function and
// no more. Usage: PhoneSuite.exe [phone folder]; the folder plays the phone (see FolderiPhone), and
// without one the folder "Phone" beside the program is used.
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using PriviZo.Mobile.iPhone;
using PriviZo.SDK.Utility;
using PriviZo.Windows.Forms;

namespace PriviZo.Host
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            // Windows always has this key; Mono's registry starts empty.
            Registry.CurrentUser.CreateSubKey(@"Software\Microsoft\Windows\CurrentVersion\Run").Close();

            iPhoneInterface phone = new FolderiPhone(args.Length > 0 ? args[0] : Folder.AppFolder + "Phone");
            ResourceInterface resource = new ResourceInterface(Folder.AppFolder + "Language.txt");
            object setting = Common2.LoadClass(Folder.DllsFolder + "Setting.dll", "SettingClass", new object[] { phone, resource });
            Common2.ndCallByName(setting, "ShowSettingForm", Common2.enmCallType.Method);

            Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "SettingForm");
            if (dialog != null) Application.Run(dialog);
        }
    }
}
