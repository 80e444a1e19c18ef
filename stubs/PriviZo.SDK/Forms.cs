// Stand-in for the phone suite SDK's PriviZo.Windows.Forms: the function base class, the language
// resource, the skinned base form, the wait form and the helpers that the settings plug-in calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace PriviZo.Windows.Forms
{
    // What the host knows of a function DLL's entry class.
    public abstract class ndFunInterface
    {
        protected object ndMobile;
        protected ResourceInterface ndResource;

        public abstract bool SingleInstance { get; }
        public abstract bool Model { get; }
        public abstract string FunctionText { get; }
        public abstract string FunctionInfo { get; }
        public abstract Image FunctionIcon { get; }
        public abstract string[] DependDlls { get; }
        public abstract bool CheckiPhoneConnected { get; }
        protected abstract Type TargetForm { get; }
    }

    // The host's resources; here its language texts only.
    public class ResourceInterface
    {
        public ResourceInterface(string languageFile)
        {
            Language = new LanguageText(languageFile);
        }

        public LanguageText Language { get; private set; }
    }

    // Texts read from a file of "key=value" lines.
    public class LanguageText
    {
        private readonly Dictionary<string, string> texts = new Dictionary<string, string>();

        public LanguageText(string file)
        {
            foreach (string line in File.ReadAllLines(file))
            {
                int equals = line.IndexOf('=');
                if (equals > 0) texts[line.Substring(0, equals).Trim()] = line.Substring(equals + 1).Trim();
            }
        }

        // An unknown key gives the key back.
        public string GetString(string key)
        {
            string text;
            return texts.TryGetValue(key, out text) ? text : key;
        }
    }

    public class ndGuiBaseForm : Form
    {
        protected ResourceInterface ndResource;

        public Image ndGuiBackground
        {
            get { return BackgroundImage; }
            set { BackgroundImage = value; BackgroundImageLayout = ImageLayout.Stretch; }
        }

        // How the skin's background is cut for stretching: left, top, right, bottom.
        public string ndSplit { get; set; }

        protected virtual void InitControls() { }

        protected virtual void SetInterface() { }

        // The controls are set up before the Load event; the skin's title-bar buttons close and minimize.
        protected override void OnLoad(EventArgs e)
        {
            InitControls();
            SetInterface();
            foreach (Control c in Controls.Find("btn_close", false)) c.Click += delegate { Close(); };
            foreach (Control c in Controls.Find("btn_minimize", false)) c.Click += delegate { WindowState = FormWindowState.Minimized; };
            base.OnLoad(e);
        }
    }

    public class ndWaitForm : Form
    {
        private readonly Label text = new Label { Dock = DockStyle.Top, Height = 40, TextAlign = ContentAlignment.MiddleCenter };
        private readonly ProgressBar progress = new ProgressBar { Dock = DockStyle.Bottom };

        public ndWaitForm()
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(300, 70);
            Controls.Add(text);
            Controls.Add(progress);
        }

        public int ProgressMaxValue
        {
            get { return progress.Maximum; }
            set { progress.Maximum = value; }
        }

        public void ShowAndSetText(string message, int value = 0)
        {
            text.Text = message;
            progress.Value = Math.Min(value, progress.Maximum);
            Show();
            Refresh();
        }

        public void ndClose()
        {
            Close();
        }
    }

    public static class Common
    {
        // The open form of that type, or null.
        public static Form CheckFormExist(Type formType)
        {
            return Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType() == formType);
        }

        // The value converted to T, or the default for null or DBNull.
        public static T DBConvertTo<T>(object value, T defaultValue)
        {
            if (value == null || value is DBNull) return defaultValue;
            return (T)Convert.ChangeType(value, typeof(T));
        }
    }

    public static class Common2
    {
        public enum enmCallType { Method }

        // Loads the assembly at that path and creates its class of that name with those arguments.
        public static object LoadClass(string assemblyFile, string className, object[] args)
        {
            Assembly assembly = Assembly.LoadFrom(assemblyFile.Replace('\\', Path.DirectorySeparatorChar));
            Type type = assembly.GetTypes().First(t => t.Name == className || t.FullName == className);
            return Activator.CreateInstance(type, args);
        }

        public static object ndCallByName(object target, string name, enmCallType callType, params object[] args)
        {
            return target.GetType().InvokeMember(name, BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, target, args);
        }
    }
}
