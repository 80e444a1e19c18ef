// Stand-in for the phone suite SDK's PriviZo.Mobile.iPhone and for the phone itself: FolderiPhone
// plays a phone over a folder that holds the phone's file system. Its Serial, IMSI, IMEI and
// VersionNumber are read from phone.ini in that folder ([Phone] section). It is connected while the
// folder exists, and raises ConnectEvent when the folder appears or goes.
using System;
using System.IO;
using System.Threading;
using PriviZo.SDK.Utility;

namespace PriviZo.Mobile.iPhone
{
    public enum ConnectNotificationMessage { Connect, DisConnect }

    public class NotificationMessage : EventArgs
    {
        public NotificationMessage(ConnectNotificationMessage message)
        {
            Message = message;
        }

        public ConnectNotificationMessage Message { get; private set; }
    }

    public delegate void iPhoneConnectEventHandler(object sender, NotificationMessage args);

    public interface iPhoneInterface
    {
        event iPhoneConnectEventHandler ConnectEvent;
        bool IsConnected { get; }
        string Serial { get; }
        string IMSI { get; }
        string IMEI { get; }
        int VersionNumber { get; }
        bool Exists(string phonePath);
        bool DownFromPhone(string phonePath, string localPath);
        bool CopyToPhone(string localPath, string phonePath);
    }

    public class FolderiPhone : iPhoneInterface
    {
        private readonly string root;
        private readonly Timer watch;
        private bool connected;

        public event iPhoneConnectEventHandler ConnectEvent;

        public FolderiPhone(string folder)
        {
            root = Path.GetFullPath(folder);
            connected = IsConnected;
            watch = new Timer(delegate { CheckConnection(); }, null, 500, 500);
        }

        private void CheckConnection()
        {
            if (IsConnected == connected) return;
            connected = !connected;
            iPhoneConnectEventHandler handler = ConnectEvent;
            if (handler != null) handler(this, new NotificationMessage(connected ? ConnectNotificationMessage.Connect : ConnectNotificationMessage.DisConnect));
        }

        private string OnPhone(string phonePath)
        {
            return Path.Combine(root, phonePath.TrimStart('/'));
        }

        // "" without a phone.
        private string Info(string key)
        {
            return IniClass.GetIniSectionKey("Phone", key, Path.Combine(root, "phone.ini"));
        }

        public bool IsConnected { get { return Directory.Exists(root); } }
        public string Serial { get { return Info("Serial"); } }
        public string IMSI { get { return Info("IMSI"); } }
        public string IMEI { get { return Info("IMEI"); } }

        public int VersionNumber
        {
            get
            {
                int version;
                return int.TryParse(Info("VersionNumber"), out version) ? version : 0;
            }
        }

        public bool Exists(string phonePath)
        {
            string path = OnPhone(phonePath);
            return IsConnected && (File.Exists(path) || Directory.Exists(path));
        }

        public bool DownFromPhone(string phonePath, string localPath)
        {
            if (!File.Exists(OnPhone(phonePath))) return false;
            File.Copy(OnPhone(phonePath), localPath, true);
            return true;
        }

        public bool CopyToPhone(string localPath, string phonePath)
        {
            if (!IsConnected) return false;
            Directory.CreateDirectory(Path.GetDirectoryName(OnPhone(phonePath)));
            File.Copy(localPath, OnPhone(phonePath), true);
            return true;
        }
    }
}
