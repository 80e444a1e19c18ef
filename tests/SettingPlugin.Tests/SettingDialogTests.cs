/*
 * These xUnit tests load the settings plug-in as the host does and drive its dialog through named
 * controls. The constructor clears the Run value and the three INI files, then creates a
 * FolderiPhone over a temporary folder that does not yet exist, so the phone starts disconnected.
 * MakePhone builds that folder as a phone: its folders, phone.ini, the update-interval INI and an
 * iCons.dat SQLite table of one user row. Open calls ShowSettingForm and requires exactly one
 * SettingForm to be open, and Dispose closes every open form and deletes the phone folder. WaitFor
 * pumps window messages while the phone's polling timer notices that its folder appeared or went.
 */
using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.Win32;
using PriviZo.Mobile.iPhone;
using PriviZo.SDK.Utility;
using PriviZo.Windows.Forms;
using Xunit;

namespace SettingPlugin.Tests
{
    // The settings function as the host loads it: Dlls/Setting.dll's SettingClass, over a folder that
    // plays the phone. The test folder is the host's folder.
    public class SettingDialogTests : IDisposable
    {
        /// <summary>
        /// The constructor creates this key, so the tests' later OpenSubKey calls find it.
        /// </summary>
        const string RunKey = @"Software\Microsoft\Windows\CurrentVersion\Run";
        /// <summary>
        /// Written into phone.ini; Serial also names the per-phone section of the backup INI.
        /// </summary>
        const string Serial = "ABC123", Imsi = "460001234567890", Imei = "356938035643809";
        /// <summary>
        /// The name of the Run value: the entry assembly's title, or "iPhone PC Suite" when that
        /// title is null or empty.
        /// </summary>
        static readonly string RunName = new AssemblyInfo(Assembly.GetEntryAssembly()).Title is string t && t != "" ? t : "iPhone PC Suite";
        static readonly string BackupIni = Folder.BackupFolder + "BackupSettingConfig.ini", OptionsIni = Folder.AppFolder + "Settings.ini";
        /// <summary>
        /// A fresh folder per test, not created here, so the phone begins disconnected.
        /// </summary>
        readonly string phoneDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
        /// <summary>
        /// Language.txt in the test folder supplies the texts asserted in the first test.
        /// </summary>
        readonly ResourceInterface resource = new ResourceInterface(Folder.AppFolder + "Language.txt");
        readonly FolderiPhone phone;

        public SettingDialogTests()
        {
            // DeleteValue with false raises no error when the value is missing.
            Registry.CurrentUser.CreateSubKey(RunKey).DeleteValue(RunName, false);
            foreach (string file in new[] { Folder.ConfigIniFile, BackupIni, OptionsIni }) File.Delete(file);
            // Its timer checks the folder every 500 ms and raises ConnectEvent on a change.
            phone = new FolderiPhone(phoneDir);
        }

        public void Dispose()
        {
            // ToList copies the list first, since closing a form removes it from OpenForms.
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) { f.Close(); f.Dispose(); }
            if (Directory.Exists(phoneDir)) Directory.Delete(phoneDir, true);
        }

        /// <summary>
        /// Maps a phone path as FolderiPhone does: "/var/mobile" becomes phoneDir/var/mobile.
        /// </summary>
        string OnPhone(string path) { return Path.Combine(phoneDir, path.TrimStart('/')); }

        const string FrequenceFile = "/var/mobile/Library/Preferences/CallShow_UpdateFrequence.ini";

        // A phone that the call-show settings serve, unless told otherwise.
        void MakePhone(int version = 300, string frequence = "4.5", DateTime? downloaded = null)
        {
            // Creating these folders also creates phoneDir, which makes the phone connected.
            Directory.CreateDirectory(OnPhone("/Applications/CallInfo.app"));
            Directory.CreateDirectory(OnPhone("/var/mobile/Library/PriviZo/DAT"));
            Directory.CreateDirectory(OnPhone("/var/mobile/Library/Preferences"));
            File.WriteAllText(Path.Combine(phoneDir, "phone.ini"), "[Phone]\nSerial=" + Serial + "\nIMSI=" + Imsi + "\nIMEI=" + Imei + "\nVersionNumber=" + version + "\n");
            // A null frequence leaves the file out, for the fallback test.
            if (frequence != null) IniClass.SetIniSectionKey("CallShowInfo", "Frequence", frequence, OnPhone(FrequenceFile));
            // A new database file; the CREATE TABLE would fail if one were left from an earlier
            // MakePhone in the same folder.
            using (SQLiteConnection db = new SQLiteConnection("Data Source=" + OnPhone("/var/mobile/Library/PriviZo/DAT/iCons.dat")))
            {
                db.Open();
                new SQLiteCommand("CREATE TABLE t_User (cardsn TEXT, phonesn TEXT, downloadTm TEXT)", db).ExecuteNonQuery();
                SQLiteCommand insert = new SQLiteCommand("INSERT INTO t_User VALUES (@card, @phone, @time)", db);
                // The stand-in InfoEncript's form of the IMSI: each byte xor 0x5A, in hex.
                insert.Parameters.AddWithValue("@card", string.Concat(Imsi.Select(c => ((c ^ 0x5A)).ToString("X2"))));
                insert.Parameters.AddWithValue("@phone", Imei);
                // Stored to the second, an hour back by default.
                insert.Parameters.AddWithValue("@time", (downloaded ?? DateTime.Now.AddHours(-1)).ToString("yyyy-MM-dd HH:mm:ss"));
                insert.ExecuteNonQuery();
            }
        }

        object Function(bool withPhone = true)
        {
            // withPhone false gives the plug-in a null phone interface.
            return Common2.LoadClass(Folder.DllsFolder + "Setting.dll", "SettingClass", new object[] { withPhone ? phone : null, resource });
        }

        Form Open(bool withPhone = true)
        {
            Common2.ndCallByName(Function(withPhone), "ShowSettingForm", Common2.enmCallType.Method);
            // Single throws unless exactly one SettingForm is open.
            return Dialogs().Single();
        }

        static Form[] Dialogs() { return Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "SettingForm").ToArray(); }

        static T Find<T>(Form form, string name) where T : Control { return (T)form.Controls.Find(name, true)[0]; }

        static void Click(Form form, string name) { Find<Button>(form, name).PerformClick(); }

        /// <summary>
        /// Reaches public instance methods of the form by name, such as EncryptDES.
        /// </summary>
        static object Call(Form form, string method, params object[] args) { return form.GetType().GetMethod(method).Invoke(form, args); }

        static void WaitFor(Func<bool> condition)
        {
            // Up to 100 rounds of 50 ms, pumping messages each round; the assert fails the test if
            // the condition never held.
            for (int i = 0; i < 100 && !condition(); i++) { Application.DoEvents(); Thread.Sleep(50); }
            Assert.True(condition());
        }

        static bool CallShowEnabled(Form form)
        {
            // True only when all six call-show controls are enabled, so false proves only that one
            // or more is disabled.
            return new[] { "lblFrequence", "numericUpDownTime", "lblUnit", "lblLastUpdate", "lblNextUpdate", "lblUpdate" }.All(n => Find<Control>(form, n).Enabled);
        }

        [Fact]
        public void Opens_with_the_language_texts_after_the_wait_form()
        {
            Form form = Open();

            Assert.Equal("Settings", form.Text);
            Assert.Equal("Software options", Find<GroupBox>(form, "gbSoft").Text);
            Assert.Equal("Run when the computer starts", Find<CheckBox>(form, "ChkAutoRun").Text);
            Assert.Equal("Cancel", Find<Button>(form, "btn_exit").Text);
            // The private wait form is read by reflection; it is disposed by the time Open
            // returns.
            Form wait = (Form)form.GetType().GetField("frmWait", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            Assert.True(wait.IsDisposed);
        }

        [Fact]
        public void Opens_and_closes_without_a_phone_interface()
        {
            Form form = Open(withPhone: false);

            Assert.False(CallShowEnabled(form));
            form.Close();
            // Closing the shown dialog also disposes it.
            Assert.True(form.IsDisposed);
        }

        [Fact]
        public void Shows_the_saved_settings()
        {
            MakePhone();
            // Any value under the name checks the box; its text is not compared.
            Registry.CurrentUser.OpenSubKey(RunKey, true).SetValue(RunName, "suite /start");
            IniClass.SetIniSectionKey("SMS", "AlwaysShowSMS", "True", Folder.ConfigIniFile);
            // The tip boxes are inverted: "0" gives checked and "1" unchecked, as the asserts
            // below and the save in the OK test show.
            IniClass.SetIniSectionKey(Serial, "AutoBackupTip", "0", BackupIni);
            IniClass.SetIniSectionKey(Serial, "RingTip", "1", BackupIni);
            // ExitInfo "false" gives chkExit checked, and ExitSytle "2" selects rbtnExit.
            IniClass.SetIniSectionKey("Options", "ExitInfo", "false", OptionsIni);
            IniClass.SetIniSectionKey("Options", "ExitSytle", "2", OptionsIni);

            Form form = Open();

            Assert.True(Find<CheckBox>(form, "ChkAutoRun").Checked);
            Assert.True(Find<CheckBox>(form, "chkSMS").Checked);
            Assert.True(Find<CheckBox>(form, "ChkAutoBackupTip").Checked);
            Assert.False(Find<CheckBox>(form, "ChkRingTip").Checked);
            Assert.True(Find<CheckBox>(form, "chkExit").Checked);
            Assert.True(Find<RadioButton>(form, "rbtnExit").Checked);
            // The exit radio buttons are enabled only while chkExit is checked.
            Assert.True(Find<RadioButton>(form, "rbtnExit").Enabled);
        }

        [Fact]
        public void Missing_settings_and_no_phone_give_the_defaults_and_lock_the_phone_options()
        {
            Form form = Open();

            Assert.False(Find<CheckBox>(form, "ChkAutoRun").Checked);
            Assert.False(Find<CheckBox>(form, "chkSMS").Checked);
            foreach (string name in new[] { "ChkAutoBackupTip", "ChkRingTip" })
            {
                Assert.False(Find<CheckBox>(form, name).Checked);
                Assert.False(Find<CheckBox>(form, name).Enabled);
            }
            Assert.False(Find<CheckBox>(form, "chkExit").Checked);
            Assert.True(Find<RadioButton>(form, "rbtnMinmize").Checked);
            // Disabled here because chkExit is unchecked.
            Assert.False(Find<RadioButton>(form, "rbtnMinmize").Enabled);
            Assert.False(Find<Button>(form, "btnAutoBackupSetting").Enabled);
            Assert.False(CallShowEnabled(form));
        }

        [Fact]
        public void OK_saves_every_setting()
        {
            MakePhone();
            Form form = Open();
            // ChkAutoBackupTip is left unchecked, so it is saved as "1".
            foreach (string name in new[] { "ChkAutoRun", "chkSMS", "ChkRingTip", "chkExit" }) Find<CheckBox>(form, name).Checked = true;
            Find<RadioButton>(form, "rbtnExit").Checked = true;
            Find<NumericUpDown>(form, "numericUpDownTime").Value = 8;

            Click(form, "btn_ok");

            Assert.Empty(Dialogs());
            // The Run value written is the running executable's path plus " /start", whatever
            // value was there before.
            Assert.Equal(Application.ExecutablePath + " /start", Registry.CurrentUser.OpenSubKey(RunKey).GetValue(RunName));
            Assert.Equal("True", IniClass.GetIniSectionKey("SMS", "AlwaysShowSMS", Folder.ConfigIniFile));
            Assert.Equal("1", IniClass.GetIniSectionKey(Serial, "AutoBackupTip", BackupIni));
            Assert.Equal("0", IniClass.GetIniSectionKey(Serial, "RingTip", BackupIni));
            Assert.Equal("false", IniClass.GetIniSectionKey("Options", "ExitInfo", OptionsIni));
            Assert.Equal("2", IniClass.GetIniSectionKey("Options", "ExitSytle", OptionsIni));
            // Parsed as a number, so any text form of 8 passes.
            Assert.Equal(8m, decimal.Parse(IniClass.GetIniSectionKey("CallShowInfo", "Frequence", OnPhone(FrequenceFile))));

            // Unchecking removes the Run value; an unknown exit style loads as minimize.
            IniClass.SetIniSectionKey("Options", "ExitSytle", "7", OptionsIni);
            form = Open();
            Assert.True(Find<RadioButton>(form, "rbtnMinmize").Checked);
            Find<CheckBox>(form, "ChkAutoRun").Checked = false;
            Click(form, "btn_ok");
            Assert.Null(Registry.CurrentUser.OpenSubKey(RunKey).GetValue(RunName));
            // The unknown style 7 loaded as minimize and saved as "1".
            Assert.Equal("1", IniClass.GetIniSectionKey("Options", "ExitSytle", OptionsIni));
        }

        [Fact]
        public void Cancel_and_the_close_button_discard_changes()
        {
            foreach (string button in new[] { "btn_exit", "btn_close" })
            {
                Form form = Open();
                Find<CheckBox>(form, "chkSMS").Checked = true;
                Find<CheckBox>(form, "ChkAutoRun").Checked = true;
                Click(form, button);
                Assert.Empty(Dialogs());
            }
            // Neither button wrote the config file or the Run value.
            Assert.False(File.Exists(Folder.ConfigIniFile));
            Assert.Null(Registry.CurrentUser.OpenSubKey(RunKey).GetValue(RunName));
        }

        [Fact]
        public void A_call_show_phone_gives_the_interval_and_the_update_times()
        {
            DateTime last = DateTime.Now.AddHours(-1);
            MakePhone(downloaded: last);
            Form form = Open();

            Assert.True(CallShowEnabled(form));
            Assert.Equal(4.5m, Find<NumericUpDown>(form, "numericUpDownTime").Value);
            Assert.Equal("Last update: Today " + last.ToString("HH:mm:ss"), Find<Label>(form, "lblLastUpdate").Text);
            // For a download at 21:00, next is 01:30 and is named Tomorrow.
            DateTime next = last.AddHours(4.5);
            string day = next.Date == DateTime.Today ? "Today" : "Tomorrow";
            Assert.Equal("Next update: " + day + " " + next.ToString("HH:mm:ss"), Find<Label>(form, "lblNextUpdate").Text);

            // Leaving the interval box recomputes the next time.
            NumericUpDown interval = Find<NumericUpDown>(form, "numericUpDownTime");
            interval.Value = 10;
            // OnLeave is invoked by reflection to raise Leave without moving focus.
            typeof(Control).GetMethod("OnLeave", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(interval, new object[] { EventArgs.Empty });
            // After Leave the label uses DateTime's default format, and the time comes from the
            // second-precision database text: a download at 09:15:30.4 gives 19:15:30.
            Assert.Equal("Next update: " + DateTime.Parse(last.ToString("yyyy-MM-dd HH:mm:ss")).AddHours(10), Find<Label>(form, "lblNextUpdate").Text);
        }

        [Fact]
        public void Update_times_near_today_are_named()
        {
            // Yesterday 10:00 plus 6 hours is yesterday 16:00; a next time already past still gets
            // a day name.
            MakePhone(frequence: "6", downloaded: DateTime.Today.AddDays(-1).AddHours(10));
            Form form = Open();
            Assert.Equal("Last update: Yesterday 10:00:00", Find<Label>(form, "lblLastUpdate").Text);
            Assert.Equal("Next update: Yesterday 16:00:00", Find<Label>(form, "lblNextUpdate").Text);
            form.Close();

            // The folder goes before each MakePhone so its database can be created again.
            Directory.Delete(phoneDir, true);
            // Today 20:00 plus 6 hours crosses midnight to tomorrow 02:00.
            MakePhone(frequence: "6", downloaded: DateTime.Today.AddHours(20));
            form = Open();
            Assert.Equal("Last update: Today 20:00:00", Find<Label>(form, "lblLastUpdate").Text);
            Assert.Equal("Next update: Tomorrow 02:00:00", Find<Label>(form, "lblNextUpdate").Text);
            form.Close();

            DateTime old = DateTime.Today.AddDays(-5).AddHours(9);
            Directory.Delete(phoneDir, true);
            MakePhone(frequence: "6", downloaded: old);
            form = Open();
            // Five days back, the date is shown as yyyy-MM-dd instead of a name.
            Assert.Equal("Last update: " + old.ToString("yyyy-MM-dd") + " 09:00:00", Find<Label>(form, "lblLastUpdate").Text);
        }

        [Fact]
        public void A_missing_or_unusable_interval_falls_back_to_six_hours()
        {
            // null leaves no file, "" an empty key beside another, "often" is not a number, and
            // "500" is a number the plug-in still refuses; each case gives 6.
            foreach (string frequence in new[] { null, "", "often", "500" })
            {
                if (Directory.Exists(phoneDir)) Directory.Delete(phoneDir, true);
                MakePhone(frequence: frequence);
                if (frequence == "") IniClass.SetIniSectionKey("CallShowInfo", "Other", "1", OnPhone(FrequenceFile));
                Form form = Open();
                Assert.Equal(6m, Find<NumericUpDown>(form, "numericUpDownTime").Value);
                form.Close();
            }
        }

        [Fact]
        public void An_old_phone_gets_no_call_show_settings()
        {
            MakePhone(version: 199);
            Form form = Open();
            Assert.False(CallShowEnabled(form));
            // Only the call-show options depend on the version; the ring tip option stays enabled.
            Assert.True(Find<CheckBox>(form, "ChkRingTip").Enabled);
        }

        [Fact]
        public void Connecting_and_disconnecting_the_phone_updates_the_dialog()
        {
            Form form = Open();
            Assert.False(CallShowEnabled(form));

            MakePhone();
            // The timer sees the new folder within 500 ms and raises ConnectEvent.
            WaitFor(() => CallShowEnabled(form));
            Assert.True(Find<Button>(form, "btnRssNewsSetting").Enabled);
            Assert.Equal(4.5m, Find<NumericUpDown>(form, "numericUpDownTime").Value);

            Directory.Delete(phoneDir, true);
            // Waits for the interval box alone, then checks the other call-show controls.
            WaitFor(() => !Find<Control>(form, "numericUpDownTime").Enabled);
            Assert.False(CallShowEnabled(form));
        }

        [Fact]
        public void The_backup_and_news_buttons_open_the_other_functions()
        {
            MakePhone();
            Form form = Open();

            Click(form, "btnAutoBackupSetting");
            // The Restore stub's dialog, opened once.
            Assert.Single(Application.OpenForms.Cast<Form>(), f => f.Text == "Auto backup settings");
            Click(form, "btnRssNewsSetting");
            Assert.Single(Application.OpenForms.Cast<Form>(), f => f.Text == "News update settings");
            Assert.True(Find<Button>(form, "btnRssNewsSetting").Enabled);
        }

        [Fact]
        public void Without_a_phone_the_other_functions_say_it_is_not_connected()
        {
            Form form = Open();
            // Both buttons are disabled without a phone, so they are enabled by hand to reach
            // their handlers.
            Find<Button>(form, "btnAutoBackupSetting").Enabled = true;
            Assert.Equal(1, OpenWindows.Closing("Information", () => Click(form, "btnAutoBackupSetting")));
            Find<Button>(form, "btnRssNewsSetting").Enabled = true;
            Assert.Equal(1, OpenWindows.Closing("Information", () => Click(form, "btnRssNewsSetting")));
            // Each click shows one "Information" box, and no backup dialog opens.
            Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f.Text == "Auto backup settings");
        }

        [Fact]
        public void Update_now_runs_the_call_show_updater()
        {
            MakePhone();
            Form form = Open();
            LinkLabel update = Find<LinkLabel>(form, "lblUpdate");
            MethodInfo click = typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance);
            // OnClick is invoked by reflection to raise the link label's Click.
            click.Invoke(update, new object[] { EventArgs.Empty });

            // The updater came from Dlls/CallShow.dll, beside the plug-in; the next click runs the same one.
            Type manager = AppDomain.CurrentDomain.GetAssemblies().Single(a => a.GetName().Name == "CallShow").GetType("PriviZo.Functions.CallShow.CallShowUpdateManager");
            // The stub returns the same form while it is undisposed, so the next click's UpdateNow
            // closes this one.
            Form updater = (Form)manager.GetMethod("GetInstance").Invoke(null, new object[] { phone, resource });
            click.Invoke(update, new object[] { EventArgs.Empty });

            Assert.True(updater.IsDisposed);
            // The settings dialog stays open, still the only one.
            Assert.Single(Dialogs());
        }

        [Fact]
        public void Asking_again_while_the_dialog_is_open_opens_no_second_one()
        {
            object function = Function();
            Common2.ndCallByName(function, "ShowSettingForm", Common2.enmCallType.Method);
            // A second call on the same function object while the dialog is open.
            Common2.ndCallByName(function, "ShowSettingForm", Common2.enmCallType.Method);
            Assert.Single(Dialogs());
            Assert.True((bool)Common2.ndCallByName(function, "CheckSettingFormExist", Common2.enmCallType.Method));
        }

        [Fact]
        public void Encrypt_and_decrypt_round_trip_through_InfoEncript()
        {
            Form form = Open();
            // The IMSI encrypts to a non-empty text that differs from it and decrypts back to it.
            string secret = (string)Call(form, "EncryptDES", Imsi);
            Assert.NotEqual("", secret);
            Assert.NotEqual(Imsi, secret);
            Assert.Equal(Imsi, Call(form, "DecryptDES", secret));
        }
    }
}
