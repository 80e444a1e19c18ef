/*
 * Shows and saves the settings dialog of a desktop tool for an iPhone. Local options live in INI
 * files and in the current user's Run registry key, while the call-show update frequency and last
 * download time come from files copied off the phone. The constructor stores the device and
 * resource interfaces and the device serial. InitControls opens a wait form, fills the controls
 * through LoadSetting and subscribes to connect events; Load runs GetCallShowInfo and closes the
 * wait form. OK calls SaveSetting, which also copies the edited frequency file back to the phone.
 * Connect events enable or disable the call-show controls on the UI thread.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using System.Data.SQLite;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using Microsoft.VisualBasic.ApplicationServices;
using PriviZo.Windows.Forms;
using PriviZo.Windows.Controls;
using PriviZo.Mobile.iPhone;
using PriviZo.SDK.Utility;
using PriviZo.Functions.Setting.Properties;
using PriviZo.Functions.CallShow;

namespace PriviZo.Functions.Setting
{
    /// <summary>
    /// Settings dialog. GetCallShowInfo writes lastupdatetime and numericUpDownTime_Leave reads it.
    /// mStrSerial is fixed once in the constructor and decides whether the per-device backup
    /// options are read and written.
    /// </summary>
    public class SettingForm : ndGuiBaseForm
    {
        private IContainer components = null;

        #region Windows 窗体设计器
        // 窗体上的控件定义
        private ndButton btn_close;
        private ndButton btn_minimize;
        private ndButton btn_exit;
        private ndButton btn_ok;
        private GroupBox gbSoft;
        private CheckBox ChkAutoRun;
        private CheckBox ChkRingTip;
        private CheckBox ChkAutoBackupTip;
        internal CheckBox chkExit;
        internal RadioButton rbtnMinmize;
        internal RadioButton rbtnExit;
        private ndButton btnAutoBackupSetting;
        private ndButton btnRssNewsSetting;
        private CheckBox chkSMS;
        /// <summary>
        /// Stays empty when the form is built without a device. LoadSetting then disables the
        /// backup options and SaveSetting skips them, even if a device connects later.
        /// </summary>
        private string mStrSerial = "";

        // 来电秀自动更新频率
        private NumericUpDown numericUpDownTime;
        private ndLabel lblFrequence;
        private ndLabel lblUnit;
        private ndLabel lblLastUpdate;
        private ndLabel lblNextUpdate;
        private LinkLabel lblUpdate;

        // 获取来电信息
        #region Private Member Variables
        private string dbpathOnPhone = "/var/mobile/Library/PriviZo/DAT/iCons.dat";
        /// <summary>
        /// Each form instance gets fresh GUID-named temp files, so two open dialogs never share
        /// one. GetCallShowInfo deletes them and downloads them again on every call.
        /// </summary>
        private string dbpathOnLocal = Path.Combine(Folder.TempFolder, System.Guid.NewGuid().ToString() + ".dat");
        /// <summary>
        /// GetCallShowInfo reads this file from the phone, and SaveSetting overwrites it there
        /// through CopyToPhone.
        /// </summary>
        private string frequencepathOnPhone = "/var/mobile/Library/Preferences/CallShow_UpdateFrequence.ini";
        private string frequencepathOnLocal = Path.Combine(Folder.TempFolder, System.Guid.NewGuid().ToString() + ".ini");
        /// <summary>
        /// Raw trimmed downloadTm text. Empty means the last update is unknown, which suppresses
        /// the next-update calculation both in GetCallShowInfo and when focus leaves the spin box.
        /// </summary>
        private string lastupdatetime = string.Empty;
        #endregion

        /// <summary>
        /// Created with the form, shown in InitControls and closed at the end of the Load handler.
        /// </summary>
        private ndWaitForm frmWait = new ndWaitForm();
        /// <summary>
        /// Can be null. IsCallShowInfoShow then returns false, which keeps the call-show controls
        /// disabled.
        /// </summary>
        protected iPhoneInterface ndMobile = null;

        /// <summary>
        /// Native export that writes its result into strOutput. EncryptDES sizes that buffer at
        /// 1024 characters, passes false as the last argument and ignores the return value.
        /// </summary>
        [DllImport("InfoEncript.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern int InfoEncrypt(string strInput, StringBuilder strOutput, bool isNeedRandom);

        /// <summary>
        /// Counterpart of InfoEncrypt, used by DecryptDES with the same 1024-character buffer.
        /// </summary>
        [DllImport("InfoEncript.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern int InfoDecrypt(string strInput, StringBuilder strOutput);

        // 清理所有正在使用的资源。
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; the rest of the teardown is left to
            // the base form.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The spin box uses one decimal place, and by the Decimal(int[]) layout
        /// (scale 1) its minimum and step are 0.5 and its start value is 3.0; its maximum stays at
        /// the NumericUpDown default of 100. The same code wires the Load, FormClosing, spin-box
        /// Leave and link-label Click handlers.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SettingForm));
            this.btn_close = new PriviZo.Windows.Controls.ndButton();
            this.btn_minimize = new PriviZo.Windows.Controls.ndButton();
            this.btn_exit = new PriviZo.Windows.Controls.ndButton();
            this.btn_ok = new PriviZo.Windows.Controls.ndButton();
            this.gbSoft = new System.Windows.Forms.GroupBox();
            this.lblUpdate = new System.Windows.Forms.LinkLabel();
            this.lblNextUpdate = new PriviZo.Windows.Controls.ndLabel();
            this.lblLastUpdate = new PriviZo.Windows.Controls.ndLabel();
            this.lblUnit = new PriviZo.Windows.Controls.ndLabel();
            this.numericUpDownTime = new System.Windows.Forms.NumericUpDown();
            this.lblFrequence = new PriviZo.Windows.Controls.ndLabel();
            this.chkExit = new System.Windows.Forms.CheckBox();
            this.rbtnMinmize = new System.Windows.Forms.RadioButton();
            this.rbtnExit = new System.Windows.Forms.RadioButton();
            this.ChkRingTip = new System.Windows.Forms.CheckBox();
            this.ChkAutoBackupTip = new System.Windows.Forms.CheckBox();
            this.chkSMS = new System.Windows.Forms.CheckBox();
            this.ChkAutoRun = new System.Windows.Forms.CheckBox();
            this.btnAutoBackupSetting = new PriviZo.Windows.Controls.ndButton();
            this.btnRssNewsSetting = new PriviZo.Windows.Controls.ndButton();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_ok)).BeginInit();
            this.gbSoft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnAutoBackupSetting)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnRssNewsSetting)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Anchor = ((AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right));
            this.btn_close.BackColor = System.Drawing.Color.Transparent;
            this.btn_close.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_close.Location = new System.Drawing.Point(388, 8);
            this.btn_close.Name = "btn_close";
            this.btn_close.ndAutoSize = false;
            this.btn_close.ndIconHoldPlace = true;
            this.btn_close.ndIconImage = null;
            this.btn_close.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_close.ndIconMore = false;
            this.btn_close.ndImageMouseDown = Resources.close_d;
            this.btn_close.ndImageMouseHover = Resources.close_h;
            this.btn_close.ndImageMouseLeave = Resources.close;
            this.btn_close.ndShowToolTipOnButton = false;
            this.btn_close.ndSplit = "3,3,3,3";
            this.btn_close.ndText = "";
            this.btn_close.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_close.ndTextColor = System.Drawing.Color.White;
            this.btn_close.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_close.ndToolTip = "";
            this.btn_close.ndToolTipColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(122)))), ((System.Int32)(((System.Byte)(117)))), ((System.Int32)(((System.Byte)(117)))));
            this.btn_close.ndToolTipFont = new System.Drawing.Font("宋体", ((System.Single)(9F)));
            this.btn_close.Size = new System.Drawing.Size(21, 21);
            this.btn_close.TabIndex = 92;
            this.btn_close.TabStop = false;
            // 
            // btn_minimize
            // 
            this.btn_minimize.Anchor = ((AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right));
            this.btn_minimize.BackColor = System.Drawing.Color.Transparent;
            this.btn_minimize.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_minimize.Location = new System.Drawing.Point(364, 8);
            this.btn_minimize.Name = "btn_minimize";
            this.btn_minimize.ndAutoSize = false;
            this.btn_minimize.ndIconHoldPlace = true;
            this.btn_minimize.ndIconImage = null;
            this.btn_minimize.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_minimize.ndIconMore = false;
            this.btn_minimize.ndImageMouseDown = Resources.minimize_d;
            this.btn_minimize.ndImageMouseHover = Resources.minimize_h;
            this.btn_minimize.ndImageMouseLeave = Resources.minimize;
            this.btn_minimize.ndShowToolTipOnButton = false;
            this.btn_minimize.ndSplit = "3,3,3,3";
            this.btn_minimize.ndText = "";
            this.btn_minimize.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_minimize.ndTextColor = System.Drawing.Color.White;
            this.btn_minimize.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_minimize.ndToolTip = "";
            this.btn_minimize.ndToolTipColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(122)))), ((System.Int32)(((System.Byte)(117)))), ((System.Int32)(((System.Byte)(117)))));
            this.btn_minimize.ndToolTipFont = new System.Drawing.Font("宋体", ((System.Single)(9F)));
            this.btn_minimize.Size = new System.Drawing.Size(21, 21);
            this.btn_minimize.TabIndex = 93;
            this.btn_minimize.TabStop = false;
            // 
            // btn_exit
            // 
            this.btn_exit.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.btn_exit.BackColor = System.Drawing.Color.Transparent;
            this.btn_exit.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_exit.Location = new System.Drawing.Point(328, 386);
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndAutoSize = false;
            this.btn_exit.ndIconHoldPlace = true;
            this.btn_exit.ndIconImage = null;
            this.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndIconMore = false;
            this.btn_exit.ndImageMouseDown = Resources.btn_d;
            this.btn_exit.ndImageMouseHover = Resources.btn_h;
            this.btn_exit.ndImageMouseLeave = Resources.btn;
            this.btn_exit.ndShowToolTipOnButton = false;
            this.btn_exit.ndSplit = "3,3,3,3";
            this.btn_exit.ndText = "#取消";
            this.btn_exit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndTextColor = System.Drawing.Color.White;
            this.btn_exit.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_exit.ndToolTip = "";
            this.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(122)))), ((System.Int32)(((System.Byte)(117)))), ((System.Int32)(((System.Byte)(117)))));
            this.btn_exit.ndToolTipFont = new System.Drawing.Font("宋体", ((System.Single)(9F)));
            this.btn_exit.Size = new System.Drawing.Size(73, 26);
            this.btn_exit.TabIndex = 94;
            this.btn_exit.TabStop = false;
            this.btn_exit.Click += new System.EventHandler(this.btn_exit_Click);
            // 
            // btn_ok
            // 
            this.btn_ok.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.btn_ok.BackColor = System.Drawing.Color.Transparent;
            this.btn_ok.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_ok.Location = new System.Drawing.Point(249, 386);
            this.btn_ok.Name = "btn_ok";
            this.btn_ok.ndAutoSize = false;
            this.btn_ok.ndIconHoldPlace = true;
            this.btn_ok.ndIconImage = null;
            this.btn_ok.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_ok.ndIconMore = false;
            this.btn_ok.ndImageMouseDown = Resources.btn_d;
            this.btn_ok.ndImageMouseHover = Resources.btn_h;
            this.btn_ok.ndImageMouseLeave = Resources.btn;
            this.btn_ok.ndShowToolTipOnButton = false;
            this.btn_ok.ndSplit = "3,3,3,3";
            this.btn_ok.ndText = "#确定";
            this.btn_ok.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_ok.ndTextColor = System.Drawing.Color.White;
            this.btn_ok.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btn_ok.ndToolTip = "";
            this.btn_ok.ndToolTipColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(122)))), ((System.Int32)(((System.Byte)(117)))), ((System.Int32)(((System.Byte)(117)))));
            this.btn_ok.ndToolTipFont = new System.Drawing.Font("宋体", ((System.Single)(9F)));
            this.btn_ok.Size = new System.Drawing.Size(73, 26);
            this.btn_ok.TabIndex = 94;
            this.btn_ok.TabStop = false;
            this.btn_ok.Click += new System.EventHandler(this.btn_ok_Click);
            // 
            // gbSoft
            // 
            this.gbSoft.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.gbSoft.BackColor = System.Drawing.Color.White;
            this.gbSoft.Controls.Add(this.lblUpdate);
            this.gbSoft.Controls.Add(this.lblNextUpdate);
            this.gbSoft.Controls.Add(this.lblLastUpdate);
            this.gbSoft.Controls.Add(this.lblUnit);
            this.gbSoft.Controls.Add(this.numericUpDownTime);
            this.gbSoft.Controls.Add(this.lblFrequence);
            this.gbSoft.Controls.Add(this.chkExit);
            this.gbSoft.Controls.Add(this.rbtnMinmize);
            this.gbSoft.Controls.Add(this.rbtnExit);
            this.gbSoft.Controls.Add(this.ChkRingTip);
            this.gbSoft.Controls.Add(this.ChkAutoBackupTip);
            this.gbSoft.Controls.Add(this.chkSMS);
            this.gbSoft.Controls.Add(this.ChkAutoRun);
            this.gbSoft.ForeColor = System.Drawing.Color.Blue;
            this.gbSoft.Location = new System.Drawing.Point(35, 69);
            this.gbSoft.Margin = new System.Windows.Forms.Padding(0);
            this.gbSoft.Name = "gbSoft";
            this.gbSoft.Size = new System.Drawing.Size(347, 250);
            this.gbSoft.TabIndex = 0;
            this.gbSoft.TabStop = false;
            this.gbSoft.Text = "#软件选项";
            // 
            // lblUpdate
            // 
            this.lblUpdate.AutoSize = true;
            this.lblUpdate.Location = new System.Drawing.Point(272, 158);
            this.lblUpdate.Name = "lblUpdate";
            this.lblUpdate.Size = new System.Drawing.Size(53, 12);
            this.lblUpdate.TabIndex = 13;
            this.lblUpdate.TabStop = true;
            this.lblUpdate.Text = "立即更新";
            this.lblUpdate.Click += new System.EventHandler(this.lblUpdate_Click);
            // 
            // lblNextUpdate
            // 
            this.lblNextUpdate.ForeColor = System.Drawing.Color.Black;
            this.lblNextUpdate.Location = new System.Drawing.Point(42, 158);
            this.lblNextUpdate.Name = "lblNextUpdate";
            this.lblNextUpdate.ndAutoSize = true;
            this.lblNextUpdate.ndHideImage = false;
            this.lblNextUpdate.ndIconImage = null;
            this.lblNextUpdate.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblNextUpdate.ndShadow = false;
            this.lblNextUpdate.Size = new System.Drawing.Size(62, 17);
            this.lblNextUpdate.TabIndex = 12;
            this.lblNextUpdate.Text = "#下次更新";
            // 
            // lblLastUpdate
            // 
            this.lblLastUpdate.ForeColor = System.Drawing.Color.Black;
            this.lblLastUpdate.Location = new System.Drawing.Point(42, 135);
            this.lblLastUpdate.Name = "lblLastUpdate";
            this.lblLastUpdate.ndAutoSize = true;
            this.lblLastUpdate.ndHideImage = false;
            this.lblLastUpdate.ndIconImage = null;
            this.lblLastUpdate.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblLastUpdate.ndShadow = false;
            this.lblLastUpdate.Size = new System.Drawing.Size(62, 17);
            this.lblLastUpdate.TabIndex = 10;
            this.lblLastUpdate.Text = "#最近更新";
            // 
            // lblUnit
            // 
            this.lblUnit.ForeColor = System.Drawing.Color.Black;
            this.lblUnit.Location = new System.Drawing.Point(239, 111);
            this.lblUnit.Name = "lblUnit";
            this.lblUnit.ndAutoSize = true;
            this.lblUnit.ndHideImage = false;
            this.lblUnit.ndIconImage = null;
            this.lblUnit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblUnit.ndShadow = false;
            this.lblUnit.Size = new System.Drawing.Size(86, 17);
            this.lblUnit.TabIndex = 9;
            this.lblUnit.Text = "#小时更新一次";
            // 
            // numericUpDownTime
            // 
            this.numericUpDownTime.DecimalPlaces = 1;
            this.numericUpDownTime.Increment = new Decimal(new int[] { 5, 0, 0, 65536 });
            this.numericUpDownTime.Location = new System.Drawing.Point(158, 109);
            this.numericUpDownTime.Minimum = new Decimal(new int[] { 5, 0, 0, 65536 });
            this.numericUpDownTime.Name = "numericUpDownTime";
            this.numericUpDownTime.Size = new System.Drawing.Size(75, 21);
            this.numericUpDownTime.TabIndex = 8;
            this.numericUpDownTime.Value = new Decimal(new int[] { 30, 0, 0, 65536 });
            this.numericUpDownTime.Leave += new System.EventHandler(this.numericUpDownTime_Leave);
            // 
            // lblFrequence
            // 
            this.lblFrequence.ForeColor = System.Drawing.Color.Black;
            this.lblFrequence.Location = new System.Drawing.Point(16, 111);
            this.lblFrequence.Name = "lblFrequence";
            this.lblFrequence.ndAutoSize = true;
            this.lblFrequence.ndHideImage = false;
            this.lblFrequence.ndIconImage = null;
            this.lblFrequence.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblFrequence.ndShadow = false;
            this.lblFrequence.Size = new System.Drawing.Size(136, 17);
            this.lblFrequence.TabIndex = 7;
            this.lblFrequence.Text = "#91来电秀自动更新频率";
            // 
            // chkExit
            // 
            this.chkExit.AutoSize = true;
            this.chkExit.BackColor = System.Drawing.Color.White;
            this.chkExit.ForeColor = System.Drawing.SystemColors.WindowText;
            this.chkExit.Location = new System.Drawing.Point(18, 181);
            this.chkExit.Name = "chkExit";
            this.chkExit.Size = new System.Drawing.Size(114, 16);
            this.chkExit.TabIndex = 5;
            this.chkExit.Text = "#退出时不再提示";
            this.chkExit.UseVisualStyleBackColor = false;
            this.chkExit.CheckedChanged += new System.EventHandler(this.chkExit_CheckedChanged);
            // 
            // rbtnMinmize
            // 
            this.rbtnMinmize.AutoSize = true;
            this.rbtnMinmize.BackColor = System.Drawing.Color.White;
            this.rbtnMinmize.ForeColor = System.Drawing.SystemColors.WindowText;
            this.rbtnMinmize.Location = new System.Drawing.Point(44, 203);
            this.rbtnMinmize.Name = "rbtnMinmize";
            this.rbtnMinmize.Size = new System.Drawing.Size(209, 16);
            this.rbtnMinmize.TabIndex = 6;
            this.rbtnMinmize.TabStop = true;
            this.rbtnMinmize.Text = "#最小化到系统托盘区，不退出程序";
            this.rbtnMinmize.UseVisualStyleBackColor = false;
            // 
            // rbtnExit
            // 
            this.rbtnExit.AutoSize = true;
            this.rbtnExit.BackColor = System.Drawing.Color.White;
            this.rbtnExit.ForeColor = System.Drawing.SystemColors.WindowText;
            this.rbtnExit.Location = new System.Drawing.Point(44, 225);
            this.rbtnExit.Name = "rbtnExit";
            this.rbtnExit.Size = new System.Drawing.Size(77, 16);
            this.rbtnExit.TabIndex = 6;
            this.rbtnExit.TabStop = true;
            this.rbtnExit.Text = "#退出程序";
            this.rbtnExit.UseVisualStyleBackColor = false;
            // 
            // ChkRingTip
            // 
            this.ChkRingTip.AutoSize = true;
            this.ChkRingTip.ForeColor = System.Drawing.SystemColors.WindowText;
            this.ChkRingTip.Location = new System.Drawing.Point(18, 86);
            this.ChkRingTip.Name = "ChkRingTip";
            this.ChkRingTip.Size = new System.Drawing.Size(174, 16);
            this.ChkRingTip.TabIndex = 4;
            this.ChkRingTip.Text = "#不再弹出铃声自动备份提示";
            this.ChkRingTip.UseVisualStyleBackColor = true;
            // 
            // ChkAutoBackupTip
            // 
            this.ChkAutoBackupTip.AutoSize = true;
            this.ChkAutoBackupTip.ForeColor = System.Drawing.SystemColors.WindowText;
            this.ChkAutoBackupTip.Location = new System.Drawing.Point(18, 64);
            this.ChkAutoBackupTip.Name = "ChkAutoBackupTip";
            this.ChkAutoBackupTip.Size = new System.Drawing.Size(174, 16);
            this.ChkAutoBackupTip.TabIndex = 3;
            this.ChkAutoBackupTip.Text = "#不再弹出手机自动备份提示";
            this.ChkAutoBackupTip.UseVisualStyleBackColor = true;
            // 
            // chkSMS
            // 
            this.chkSMS.AutoSize = true;
            this.chkSMS.ForeColor = System.Drawing.SystemColors.WindowText;
            this.chkSMS.Location = new System.Drawing.Point(18, 42);
            this.chkSMS.Name = "chkSMS";
            this.chkSMS.Size = new System.Drawing.Size(210, 16);
            this.chkSMS.TabIndex = 2;
            this.chkSMS.Text = "#接收到短信直接显示出短信的内容";
            this.chkSMS.UseVisualStyleBackColor = true;
            // 
            // ChkAutoRun
            // 
            this.ChkAutoRun.AutoSize = true;
            this.ChkAutoRun.ForeColor = System.Drawing.SystemColors.WindowText;
            this.ChkAutoRun.Location = new System.Drawing.Point(18, 20);
            this.ChkAutoRun.Name = "ChkAutoRun";
            this.ChkAutoRun.Size = new System.Drawing.Size(102, 16);
            this.ChkAutoRun.TabIndex = 1;
            this.ChkAutoRun.Text = "#开机自动运行";
            this.ChkAutoRun.UseVisualStyleBackColor = true;
            // 
            // btnAutoBackupSetting
            // 
            this.btnAutoBackupSetting.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.btnAutoBackupSetting.BackColor = System.Drawing.Color.Transparent;
            this.btnAutoBackupSetting.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btnAutoBackupSetting.Location = new System.Drawing.Point(35, 335);
            this.btnAutoBackupSetting.Name = "btnAutoBackupSetting";
            this.btnAutoBackupSetting.ndAutoSize = false;
            this.btnAutoBackupSetting.ndIconHoldPlace = true;
            this.btnAutoBackupSetting.ndIconImage = null;
            this.btnAutoBackupSetting.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnAutoBackupSetting.ndIconMore = false;
            this.btnAutoBackupSetting.ndImageMouseDown = Resources.button2_d;
            this.btnAutoBackupSetting.ndImageMouseHover = Resources.button2_h;
            this.btnAutoBackupSetting.ndImageMouseLeave = Resources.button2;
            this.btnAutoBackupSetting.ndShowToolTipOnButton = false;
            this.btnAutoBackupSetting.ndSplit = "3,3,3,3";
            this.btnAutoBackupSetting.ndText = "#自动备份设置";
            this.btnAutoBackupSetting.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnAutoBackupSetting.ndTextColor = System.Drawing.Color.Black;
            this.btnAutoBackupSetting.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btnAutoBackupSetting.ndToolTip = "";
            this.btnAutoBackupSetting.ndToolTipColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(122)))), ((System.Int32)(((System.Byte)(117)))), ((System.Int32)(((System.Byte)(117)))));
            this.btnAutoBackupSetting.ndToolTipFont = new System.Drawing.Font("宋体", ((System.Single)(9F)));
            this.btnAutoBackupSetting.Size = new System.Drawing.Size(107, 23);
            this.btnAutoBackupSetting.TabIndex = 96;
            this.btnAutoBackupSetting.TabStop = false;
            this.btnAutoBackupSetting.Click += new System.EventHandler(this.btnAutoBackupSetting_Click);
            // 
            // btnRssNewsSetting
            // 
            this.btnRssNewsSetting.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.btnRssNewsSetting.BackColor = System.Drawing.Color.Transparent;
            this.btnRssNewsSetting.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btnRssNewsSetting.Location = new System.Drawing.Point(151, 335);
            this.btnRssNewsSetting.Name = "btnRssNewsSetting";
            this.btnRssNewsSetting.ndAutoSize = false;
            this.btnRssNewsSetting.ndIconHoldPlace = true;
            this.btnRssNewsSetting.ndIconImage = null;
            this.btnRssNewsSetting.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnRssNewsSetting.ndIconMore = false;
            this.btnRssNewsSetting.ndImageMouseDown = Resources.button2_d;
            this.btnRssNewsSetting.ndImageMouseHover = Resources.button2_h;
            this.btnRssNewsSetting.ndImageMouseLeave = Resources.button2;
            this.btnRssNewsSetting.ndShowToolTipOnButton = false;
            this.btnRssNewsSetting.ndSplit = "3,3,3,3";
            this.btnRssNewsSetting.ndText = "#新闻更新设置";
            this.btnRssNewsSetting.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnRssNewsSetting.ndTextColor = System.Drawing.Color.Black;
            this.btnRssNewsSetting.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)134));
            this.btnRssNewsSetting.ndToolTip = "";
            this.btnRssNewsSetting.ndToolTipColor = System.Drawing.Color.FromArgb(((System.Int32)(((System.Byte)(122)))), ((System.Int32)(((System.Byte)(117)))), ((System.Int32)(((System.Byte)(117)))));
            this.btnRssNewsSetting.ndToolTipFont = new System.Drawing.Font("宋体", ((System.Single)(9F)));
            this.btnRssNewsSetting.Size = new System.Drawing.Size(107, 23);
            this.btnRssNewsSetting.TabIndex = 96;
            this.btnRssNewsSetting.TabStop = false;
            this.btnRssNewsSetting.Click += new System.EventHandler(this.btnRssNewsSetting_Click);
            // 
            // SettingForm
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(417, 422);
            this.Controls.Add(this.btnRssNewsSetting);
            this.Controls.Add(this.btnAutoBackupSetting);
            this.Controls.Add(this.gbSoft);
            this.Controls.Add(this.btn_ok);
            this.Controls.Add(this.btn_exit);
            this.Controls.Add(this.btn_close);
            this.Controls.Add(this.btn_minimize);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(160, 115);
            this.Name = "SettingForm";
            this.ndGuiBackground = Resources.background_white;
            this.ndSplit = "140,60,20,55";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "设置";
            this.Load += new System.EventHandler(this.SettingForm_Load);
            this.FormClosing += new FormClosingEventHandler(this.SettingForm_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_ok)).EndInit();
            this.gbSoft.ResumeLayout(false);
            this.gbSoft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnAutoBackupSetting)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnRssNewsSetting)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Folder.CheckFolder runs before any INI path under Folder is used. The serial is read
        /// only here, so a later device change does not update it.
        /// </summary>
        public SettingForm(iPhoneInterface Mobile, Windows.Forms.ResourceInterface iResource)
        {
            // 必需，设计器支持
            InitializeComponent();

            // 记住接口
            ndMobile = Mobile;
            // Stored in the base form's field, which every language lookup in this class goes
            // through.
            ndResource = iResource;

            // 检查文件夹
            Folder.CheckFolder();

            // 获取设备序列号
            if (ndMobile != null)
            {
                mStrSerial = ndMobile.Serial;
            }
        }

        // 初始化本窗体上的控件
        protected override void InitControls()
        {
            base.InitControls();

            // Wait Form
            frmWait.ProgressMaxValue = 100;
            // The progress maximum of 100 matches the value of 100 passed by the Load handler just
            // before it closes the wait form.
            frmWait.ShowAndSetText(String.Format(ndResource.Language.GetString("Common.Message.WaitConnect"), ndResource.Language.GetString("Setting.Text")));

            // 加载设置
            LoadSetting();

            // 注册连线协议
            if (ndMobile != null)
            {
                // Removing before adding leaves exactly one subscription if InitControls runs more
                // than once. Removing a handler that was never added does nothing.
                ndMobile.ConnectEvent -= new iPhoneConnectEventHandler(ndMobile_ConnectEvent);
                ndMobile.ConnectEvent += new iPhoneConnectEventHandler(ndMobile_ConnectEvent);
            }
        }

        // 重置窗体使用的控件文本，字体等
        protected override void SetInterface()
        {
            // Replaces the designer texts with language-resource strings.
            base.SetInterface();

            // 窗体
            this.Text = ndResource.Language.GetString("Setting.Text");

            // 按钮
            gbSoft.Text = ndResource.Language.GetString("Setting.GroupBox.SoftText");
            ChkAutoRun.Text = ndResource.Language.GetString("Setting.CheckBox.AutoRunText");
            chkSMS.Text = ndResource.Language.GetString("Setting.CheckBox.SendSMS");
            ChkAutoBackupTip.Text = ndResource.Language.GetString("Setting.CheckBox.AutoBackupText");
            ChkRingTip.Text = ndResource.Language.GetString("Setting.CheckBox.RingText");
            chkExit.Text = ndResource.Language.GetString("Setting.CheckBox.ExitText");
            rbtnMinmize.Text = ndResource.Language.GetString("Setting.RaidoButton.MiniText");
            rbtnExit.Text = ndResource.Language.GetString("Setting.RaidoButton.ExitText");
            btnAutoBackupSetting.ndText = ndResource.Language.GetString("Setting.Button.AutoBackupSetting");
            btnRssNewsSetting.ndText = ndResource.Language.GetString("Setting.Button.RssNewsSetting");

            btn_ok.Text = ndResource.Language.GetString("Common.Button.OK");
            btn_exit.Text = ndResource.Language.GetString("Common.Button.Cancel");

            // 来电秀
            lblFrequence.Text = ndResource.Language.GetString("Setting.Label.ShowFrequece");
            lblUnit.Text = ndResource.Language.GetString("Setting.Label.ShowUnit");
            // Formatting with an empty argument shows only the label prefix until GetCallShowInfo
            // fills in real times.
            lblLastUpdate.Text = String.Format(ndResource.Language.GetString("Setting.Label.LastUpdate"), string.Empty);
            lblNextUpdate.Text = String.Format(ndResource.Language.GetString("Setting.Label.NextUpdate"), string.Empty);
            lblUpdate.Text = String.Format(ndResource.Language.GetString("Setting.Label.UpdateNow"), string.Empty);
        }


        // 从手机读取来电秀的更新频率及最近更新时间，并据此设定界面状态
        public void GetCallShowInfo()
        {
            // Init
            lastupdatetime = string.Empty;

            #region 更新频率
            // When call-show is unavailable, all six related controls are disabled and no phone
            // file is touched.
            if (this.IsCallShowInfoShow() == false)
            {
                lblFrequence.Enabled = false;
                numericUpDownTime.Enabled = false;
                lblUnit.Enabled = false;
                lblLastUpdate.Enabled = false;
                lblNextUpdate.Enabled = false;
                lblUpdate.Enabled = false;
            }
            else
            {
                lblFrequence.Enabled = true;
                numericUpDownTime.Enabled = true;
                lblUnit.Enabled = true;
                lblLastUpdate.Enabled = true;
                lblNextUpdate.Enabled = true;
                lblUpdate.Enabled = true;

                // 清除垃圾
                if (File.Exists(dbpathOnLocal) == true)
                {
                    // Deletion errors are ignored; the following download overwrites the file
                    // anyway.
                    try { File.Delete(dbpathOnLocal); }
                    catch { }
                }
                if (File.Exists(frequencepathOnLocal) == true)
                {
                    try { File.Delete(frequencepathOnLocal); }
                    catch { }
                }

                // A missing frequency file on the phone gives the default of 6 hours.
                if (ndMobile.Exists(frequencepathOnPhone) == true)
                {
                    try
                    {
                        // If the download returns false, the spin box keeps its previous value,
                        // because there is no else branch.
                        if (ndMobile.DownFromPhone(frequencepathOnPhone, frequencepathOnLocal) == true)
                        {
                            // 统一文件的换行符为\r\n;
                            string strContent = string.Empty;
                            // Line endings are unified to CRLF before the INI reader sees the
                            // file. For example, "a\nb\r\nc" becomes "a\nb\nc" and then
                            // "a\r\nb\r\nc"; without the first replace, existing CRLF pairs would
                            // turn into "\r\r\n".
                            using (StreamReader sr = new StreamReader(frequencepathOnLocal))
                            {
                                strContent = sr.ReadToEnd();
                                strContent = strContent.Replace("\r\n", "\n");
                                strContent = strContent.Replace("\n", "\r\n");
                            }
                            using (StreamWriter sw = new StreamWriter(frequencepathOnLocal))
                            {
                                sw.Write(strContent);
                            }

                            // An empty key gives 6. An unparsable value, or one outside the
                            // control's range of 0.5 to 100, throws and the catch below also sets
                            // 6.
                            if (IniClass.GetIniSectionKey("CallShowInfo", "Frequence", frequencepathOnLocal) != string.Empty)
                            {
                                numericUpDownTime.Value = decimal.Parse(IniClass.GetIniSectionKey("CallShowInfo", "Frequence", frequencepathOnLocal));
                            }
                            else
                            {
                                numericUpDownTime.Value = 6;
                            }
                        }
                    }
                    catch
                    {
                        numericUpDownTime.Value = 6;
                    }
                }
                else
                {
                    numericUpDownTime.Value = 6;
                }

                // The last update time is read from the phone's SQLite database, copied locally,
                // only when that database exists.
                if (ndMobile.Exists(dbpathOnPhone) == true)
                {
                    try
                    {
                        if (ndMobile.DownFromPhone(dbpathOnPhone, dbpathOnLocal) == true)
                        {
                            // 连接数据库文件
                            SQLiteConnection SQLiteConnectionUpdate = SQLiteClass.GetSQLiteConnectionFromFile(dbpathOnLocal);

                            // 用最近更新时间填充数据库文件
                            string strMsg = string.Empty;
                            // Picks the newest downloadTm among rows whose cardsn equals
                            // EncryptDES of the IMSI and whose phonesn equals the IMEI (null
                            // becomes empty). Single quotes are doubled so each value stays inside
                            // its SQL literal. If no rows match, MAX yields NULL, DBConvertTo
                            // returns empty, DateTime.Parse throws and the catch leaves both the
                            // label and lastupdatetime unchanged.
                            DataTable dt = SQLiteClass.ExecuteSQL(@"SELECT MAX(downloadTm) as downloadTm from t_User  where cardsn ='" + EncryptDES(ndMobile.IMSI).Replace("'", "''") + @"' and phonesn ='" + (ndMobile.IMEI ?? string.Empty).Replace("'", "''") + @"'", SQLiteConnectionUpdate, ref strMsg);

                            var lastupdateDate = "";
                            var lastupdateTime = "";
                            // The date part becomes a today, yesterday or tomorrow word when it
                            // matches, otherwise yyyy-MM-dd. For example, a download yesterday at
                            // 23:10 shows the yesterday word plus "23:10:00".
                            DateTime d = DateTime.Parse(Common.DBConvertTo<string>(dt.Rows[0]["downloadTm"], string.Empty));
                            lastupdateTime = d.ToString("HH:mm:ss");
                            if (d.Date == DateTime.Now.Date)
                            {
                                lastupdateDate = ndResource.Language.GetString("Calendar.Button.Today");// "今天";
                            }
                            else if (d.Date == DateTime.Now.Date.AddDays(-1))
                            {
                                lastupdateDate = ndResource.Language.GetString("CallHistory.ListViewGroup.Yesterday");// "昨天";
                            }
                            else if (d.Date == DateTime.Now.Date.AddDays(1))
                            {
                                lastupdateDate = ndResource.Language.GetString("CallShow.Message.Tomorrow");
                            }
                            else
                            {
                                lastupdateDate = d.ToString("yyyy-MM-dd");
                            }

                            // 最后更新时间
                            lblLastUpdate.Text = String.Format(ndResource.Language.GetString("Setting.Label.LastUpdate"), (lastupdateDate + " " + lastupdateTime));
                            // Set only after parsing and the label update succeed, so the
                            // next-update step below runs only with a valid time.
                            lastupdatetime = Common.DBConvertTo<string>(dt.Rows[0]["downloadTm"], string.Empty).Trim();
                        }
                    }
                    catch
                    {
                    }
                }

                // 下次更新时间
                if (lastupdatetime != string.Empty)
                {
                    // The next update is the last update plus the spin-box hours. For example,
                    // 22:00 yesterday plus 3.0 gives 01:00 today, shown as the today word plus
                    // "01:00:00".
                    try
                    {
                        var nextupdateDate = "";
                        var nextupdateTime = "";
                        DateTime d = DateTime.Parse(lastupdatetime);
                        // The decimal hours are cast to double, so a value of 2.5 adds two and a
                        // half hours.
                        DateTime n = d.AddHours((double)numericUpDownTime.Value);
                        nextupdateTime = n.ToString("HH:mm:ss");

                        if (n.Date == DateTime.Now.Date)
                        {
                            nextupdateDate = ndResource.Language.GetString("Calendar.Button.Today");
                        }
                        else if (n.Date == DateTime.Now.Date.AddDays(-1))
                        {
                            nextupdateDate = ndResource.Language.GetString("CallHistory.ListViewGroup.Yesterday");
                        }
                        else if (n.Date == DateTime.Now.Date.AddDays(1))
                        {
                            nextupdateDate = ndResource.Language.GetString("CallShow.Message.Tomorrow");
                        }
                        else
                        {
                            nextupdateDate = n.ToString("yyyy-MM-dd");
                        }

                        lblNextUpdate.Text = String.Format(ndResource.Language.GetString("Setting.Label.NextUpdate"), nextupdateDate + " " + nextupdateTime);
                    }
                    catch
                    {
                    }
                }
            }
            #endregion
        }

        // 载入设置
        private void LoadSetting()
        {
            // Each section falls back to a default when its key is missing or empty. Any exception
            // ends loading early and leaves the later controls at their designer values.
            string strMsg = "";
            try
            {
                // 软件部分
                CheckAutoRunStatus();
                // Only "true" in any letter case checks the box. SaveSetting writes
                // bool.ToString() ("True" or "False"), which is why the value is lowered before
                // comparing.
                strMsg = IniClass.GetIniSectionKey("SMS", "AlwaysShowSMS", Folder.ConfigIniFile);
                if(string.IsNullOrEmpty(strMsg) == false)
                {
                    if(strMsg.ToLower() == "true")
                    {
                        chkSMS.Checked = true;
                    }
                    else
                    {
                        chkSMS.Checked = false;
                    }
                }
                else
                {
                    chkSMS.Checked = false;
                }

                // 备份及恢复部分
                if (mStrSerial != "")
                {
                    // 连接备份恢复
                    strMsg = IniClass.GetIniSectionKey(mStrSerial, "AutoBackupTip", Folder.BackupFolder + "BackupSettingConfig.ini").Trim();
                    // "0" means the tip is suppressed, so the box is checked; "1", any other value
                    // or a missing value unchecks it. This matches what SaveSetting writes.
                    if (string.IsNullOrEmpty(strMsg) == false)
                    {
                        if (strMsg == "0")
                        {
                            ChkAutoBackupTip.Checked = true;
                        }
                        else
                        {
                            ChkAutoBackupTip.Checked = false;
                        }
                    }
                    else
                    {
                        ChkAutoBackupTip.Checked = false;
                    }

                    // 来电自动备份提示
                    strMsg = IniClass.GetIniSectionKey(mStrSerial, "RingTip", Folder.BackupFolder + "BackupSettingConfig.ini").Trim();
                    // Same 0/1 mapping as AutoBackupTip, kept under the device serial's section.
                    if (string.IsNullOrEmpty(strMsg) == false)
                    {
                        if (strMsg == "0")
                        {
                            ChkRingTip.Checked = true;
                        }
                        else
                        {
                            ChkRingTip.Checked = false;
                        }
                    }
                    else
                    {
                        ChkRingTip.Checked = false;
                    }
                }
                else
                {
                    // Without a serial, both tip boxes and both setting buttons are disabled. A
                    // later connect event re-enables only the two buttons.
                    ChkAutoBackupTip.Checked = false;
                    ChkAutoBackupTip.Enabled = false;
                    ChkRingTip.Checked = false;
                    ChkRingTip.Enabled = false;

                    btnAutoBackupSetting.Enabled = false;
                    btnRssNewsSetting.Enabled = false;
                }

                // 退出选项部分
                strMsg = IniClass.GetIniSectionKey("Options", "ExitInfo", Folder.AppFolder + "Settings.ini").Trim().ToLower();
                // The stored value is inverted: "false" means no exit prompt, so chkExit is
                // checked.
                if (string.IsNullOrEmpty(strMsg) == false)
                {
                    if (strMsg == "false")
                    {
                        chkExit.Checked = true;
                    }
                    else
                    {
                        chkExit.Checked = false;
                    }
                }
                else
                {
                    chkExit.Checked = false;
                }
                // 设置换钮可用状态
                SetRadioButtonStatus(chkExit.Checked);

                // 退出选项部分
                strMsg = IniClass.GetIniSectionKey("Options", "ExitSytle", Folder.AppFolder + "Settings.ini").Trim();
                // "1" or any unknown value selects minimize and "2" selects exit. The "0" that
                // SaveSetting writes when neither is checked therefore loads as minimize.
                if (string.IsNullOrEmpty(strMsg) == false)
                {
                    switch (strMsg)
                    {
                        case "1":
                            rbtnMinmize.Checked = true;
                            break;
                        case "2":
                            rbtnExit.Checked = true;
                            break;
                        default:
                            rbtnMinmize.Checked = true;
                            break;
                    }
                }
                else
                {
                    rbtnMinmize.Checked = true;
                }
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.ToString());
            }
        }

        // 检查自动运行状态
        private void CheckAutoRunStatus()
        {
            // The key is opened read-only; only whether the value exists is checked here.
            RegistryKey key = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", false);
            string strRunName = "";
            // 获取应用程序名称
            AssemblyInfo _AssemblyInfo = new AssemblyInfo(System.Reflection.Assembly.GetEntryAssembly());
            if (_AssemblyInfo != null)
            {
                strRunName = _AssemblyInfo.Title;
            }
            // An empty assembly title falls back to a fixed name. SaveSetting uses the same rule,
            // so both methods look up the same value name.
            if (string.IsNullOrEmpty(strRunName))
            {
                strRunName = "iPhone PC Suite";
            }

            object value = key.GetValue(strRunName);
            key.Close();
            // Only the presence of the value matters; its command line is not compared.
            ChkAutoRun.Checked = value != null;
        }

        // 设置换钮可用状态
        private void SetRadioButtonStatus(bool value)
        {
            rbtnMinmize.Enabled = value;
            rbtnExit.Enabled = value;
        }

        // 保存设置
        private void SaveSetting()
        {
            // 开机自动运行
            try
            {
                // The whole registry step sits in one try, so any failure is only logged and the
                // other sections still save.
                RegistryKey key = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true);
                string strRunName = "";
                // 获取应用程序名称
                AssemblyInfo _AssemblyInfo = new AssemblyInfo(System.Reflection.Assembly.GetEntryAssembly());
                if (_AssemblyInfo != null)
                {
                    strRunName = _AssemblyInfo.Title;
                }
                if (string.IsNullOrEmpty(strRunName))
                {
                    strRunName = "iPhone PC Suite";
                }

                if (ChkAutoRun.Checked)
                {
                    // An existing entry is left untouched, even if its path differs from the
                    // current executable.
                    if (key.GetValue(strRunName) == null) // 判断之前有没有设置过自启动,没有则设置
                    {
                        // The entry launches the executable with the " /start" argument.
                        key.SetValue(strRunName, Application.ExecutablePath + " /start");
                    }
                }
                else
                {
                    if (key.GetValue(strRunName) != null) // 判断之前有没有取消过,没有则取消
                    {
                        key.DeleteValue(strRunName);
                    }
                }
                key.Close();
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.ToString());
            }

            // 往配置文件写入短信直接显示
            try
            {
                // Writes "True" or "False", which LoadSetting reads case-insensitively.
                IniClass.SetIniSectionKey("SMS", "AlwaysShowSMS", chkSMS.Checked.ToString(), Folder.ConfigIniFile);
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.ToString());
            }

            // 备份及恢复部分
            try
            {
                // Per-device keys go under the serial's section, so nothing is written when no
                // device was present at construction.
                if (mStrSerial != "")
                {
                    // 写备份恢复
                    if (ChkAutoBackupTip.Checked == true)
                    {
                        IniClass.SetIniSectionKey(mStrSerial, "AutoBackupTip", "0", Folder.BackupFolder + "BackupSettingConfig.ini");
                    }
                    else
                    {
                        IniClass.SetIniSectionKey(mStrSerial, "AutoBackupTip", "1", Folder.BackupFolder + "BackupSettingConfig.ini");
                    }

                    // 写自动备份提示
                    if (ChkRingTip.Checked == true)
                    {
                        IniClass.SetIniSectionKey(mStrSerial, "RingTip", "0", Folder.BackupFolder + "BackupSettingConfig.ini");
                    }
                    else
                    {
                        IniClass.SetIniSectionKey(mStrSerial, "RingTip", "1", Folder.BackupFolder + "BackupSettingConfig.ini");
                    }
                }
                else
                {
                    Debug.WriteLine("没有iPhone连接或者已经换iPhone，所以关于iPhone的配置没有写入配置文件");
                }
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.ToString());
            }

            // 退出选项部分
            try
            {
                if (chkExit.Checked == true)
                {
                    // Inverted on purpose to match LoadSetting: a checked box is stored as
                    // "false".
                    IniClass.SetIniSectionKey("Options", "ExitInfo", "false", Folder.AppFolder + "Settings.ini");
                }
                else
                {
                    IniClass.SetIniSectionKey("Options", "ExitInfo", "true", Folder.AppFolder + "Settings.ini");
                }
                if (rbtnMinmize.Checked == true)
                {
                    IniClass.SetIniSectionKey("Options", "ExitSytle", "1", Folder.AppFolder + "Settings.ini");
                }
                else if (rbtnExit.Checked == true)
                {
                    IniClass.SetIniSectionKey("Options", "ExitSytle", "2", Folder.AppFolder + "Settings.ini");
                }
                else
                {
                    // Reached only when neither radio button is checked.
                    IniClass.SetIniSectionKey("Options", "ExitSytle", "0", Folder.AppFolder + "Settings.ini");
                }
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.ToString());
            }

            // 来电秀
            try
            {
                // Enabled is set only by GetCallShowInfo and the connect handler, so it marks
                // whether call-show was available. The value is written with one decimal, for
                // example "3.0", into the downloaded local file, which is then copied back to the
                // phone.
                if (numericUpDownTime.Enabled == true)
                {
                    IniClass.SetIniSectionKey("CallShowInfo", "Frequence", numericUpDownTime.Value.ToString(), frequencepathOnLocal);
                    ndMobile.CopyToPhone(frequencepathOnLocal, frequencepathOnPhone);
                }
            }
            catch (Exception e)
            {
                Debug.WriteLine(e.ToString());
            }
        }

        // 响应连线后的动作
        private void ndMobile_ConnectEvent(object sender, NotificationMessage args)
        {
            // A disconnect disables only the call-show controls; the backup and news buttons stay
            // as they are. Every other message re-enables those buttons and reloads call-show
            // data, and GetCallShowInfo checks availability again.
            if (args.Message == ConnectNotificationMessage.DisConnect)
            {
                if (this.InvokeRequired)
                {
                    // Invoke runs the delegate on the UI thread and blocks the event thread until
                    // it finishes.
                    this.Invoke(
                       (ThreadStart)delegate
                       {
                            lblFrequence.Enabled = false;
                            numericUpDownTime.Enabled = false;
                            lblUnit.Enabled = false;
                            lblLastUpdate.Enabled = false;
                            lblNextUpdate.Enabled = false;
                            lblUpdate.Enabled = false;
                       }
                    );
                }
                else
                {
                    lblFrequence.Enabled = false;
                    numericUpDownTime.Enabled = false;
                    lblUnit.Enabled = false;
                    lblLastUpdate.Enabled = false;
                    lblNextUpdate.Enabled = false;
                    lblUpdate.Enabled = false;
                }
            }
            else
            {
                 if (this.InvokeRequired)
                 {
                     this.Invoke(
                        (ThreadStart)delegate
                        {
                            btnAutoBackupSetting.Enabled = true;
                            btnRssNewsSetting.Enabled = true;
                            GetCallShowInfo();
                        }
                     );
                 }
                 else
                 {
                     btnAutoBackupSetting.Enabled = true;
                     btnRssNewsSetting.Enabled = true;
                     GetCallShowInfo();
                 }
            }
        }

        // 判断来电秀功能是否可以显示
        public bool IsCallShowInfoShow()
        {
            // Starts as true and each failed condition sets it to false. The file checks still run
            // after an earlier check has failed.
            bool bolResult = true;

            // 跟iPhone连接并且不锁屏
            if (ndMobile != null && ndMobile.IsConnected)
            {

                // A device version below 200 or a missing IMSI rules the feature out.
                if (ndMobile.VersionNumber < 200 || string.IsNullOrEmpty(ndMobile.IMSI))
                {
                    bolResult = false;
                }

                string strControlFile = "/Applications/CallInfo.app";
                // Same path as dbpathOnPhone; both this file and the app folder must exist.
                string strSqliteFile = "/var/mobile/Library/PriviZo/DAT/iCons.dat";

                if (!(ndMobile.Exists(strControlFile) && ndMobile.Exists(strSqliteFile)))
                {
                    bolResult = false;
                }
            }
            else
            { bolResult = false; }

            return bolResult;
        }

        // 加密
        public string EncryptDES(string encryptString)
        {
            // Any exception from the native call, such as the DLL or entry point not being found,
            // returns an empty string instead.
            StringBuilder strEncryptString = new StringBuilder(1024);

            try
            {
                InfoEncrypt(encryptString, strEncryptString, false);
            }
            catch (Exception)
            { return ""; }

            return strEncryptString.ToString();
        }

        // 解密
        public string DecryptDES(string decryptString)
        {
            // Same buffer size and empty-string fallback as EncryptDES.
            StringBuilder strDecryptString = new StringBuilder(1024);
            try
            {
                InfoDecrypt(decryptString, strDecryptString);
            }
            catch (Exception)
            { return ""; }
            return strDecryptString.ToString();
        }

        // 确定键点击后，保存设置
        private void btn_ok_Click(object sender, EventArgs e)
        {
            // The settings are saved before closing; Cancel and the close path skip this step.
            SaveSetting();
            this.Close();
        }

        // 退出键点击后，直接关闭窗体
        private void btn_exit_Click(object sender, EventArgs e)
        {
            // Closes without saving, so control changes are discarded.
            this.Close();
        }

        // 退出选项是否激活
        private void chkExit_CheckedChanged(object sender, EventArgs e)
        {
            // Keeps the exit-style radio buttons usable only while chkExit is checked.
            SetRadioButtonStatus(chkExit.Checked);
        }

        // 自动备份设置
        private void btnAutoBackupSetting_Click(object sender, EventArgs e)
        {
            // The button is disabled while the loaded form runs, which blocks repeated clicks. It
            // is re-enabled at the end whether loading succeeded, failed or no device was
            // connected.
            btnAutoBackupSetting.Enabled = false;

            object obj;
            if (ndMobile != null && ndMobile.IsConnected)
            {
                try
                {
                    string strLoadUrl = Folder.DllsFolder.TrimEnd('\\') + "\\Restore.dll";
                    string strClassName = "BackupAndRestore";
                    // Common2.LoadClass gets the DLL path, the class name and the constructor
                    // arguments. A null result skips the method call.
                    obj = Common2.LoadClass(strLoadUrl, strClassName, new object[] { ndMobile, this.ndResource }); //创建对象

                    if (obj != null)
                    {
                        Common2.ndCallByName(obj, "ShowBackupSettingForm", Common2.enmCallType.Method); //ShowBackupSettingForm窗体
                    }
                }
                catch (Exception ex)
                {
                    Debug.WriteLine(ex.ToString());
                }

            }
            else
            {
                // Shown instead of loading the DLL when no device is connected.
                MessageBox.Show(ndResource.Language.GetString("Common.Message.NotConnect"), ndResource.Language.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            btnAutoBackupSetting.Enabled = true;
        }

        // 新闻更新设置
        private void btnRssNewsSetting_Click(object sender, EventArgs e)
        {
            btnRssNewsSetting.Enabled = false;

            object obj;
            if (ndMobile != null && ndMobile.IsConnected)
            {
                try
                {
                    string strLoadUrl = Folder.DllsFolder.TrimEnd('\\') + "\\RssNews.dll";
                    string strClassName = "RssNews_Entry";
                    obj = Common2.LoadClass(strLoadUrl, strClassName, new object[] { ndMobile, this.ndResource }); //创建对象

                    if (obj != null)
                    {
                        // BeginCheck is called before ShowRssSetting on the same loaded object.
                        Common2.ndCallByName(obj, "BeginCheck", Common2.enmCallType.Method);
                        Common2.ndCallByName(obj, "ShowRssSetting", Common2.enmCallType.Method); //ShowRssSetting窗体
                    }
                }
                catch (Exception ex)
                {
                    Debug.WriteLine(ex.ToString());
                }
            }
            else
            {
                MessageBox.Show(ndResource.Language.GetString("Common.Message.NotConnect"), ndResource.Language.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            btnRssNewsSetting.Enabled = true;
        }

        private void SettingForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (ndMobile != null)
            {
                // Unsubscribing stops device events from reaching a form that is closing.
                ndMobile.ConnectEvent -= new iPhoneConnectEventHandler(ndMobile_ConnectEvent);
            }
        }

        /// <summary>
        /// Runs GetCallShowInfo first, then shows 100 percent and closes the wait form opened in
        /// InitControls.
        /// </summary>
        private void SettingForm_Load(object sender, EventArgs e)
        {
            // 获取插上了的iPhone信息
            GetCallShowInfo();

            frmWait.ShowAndSetText(String.Format(ndResource.Language.GetString("Common.Message.WaitConnect"), ndResource.Language.GetString("Setting.Text")), 100);
            frmWait.ndClose();
        }
        /// <summary>
        /// Recalculates the next update when focus leaves the spin box. This uses
        /// DateTime.ToString() in its default format instead of the today/yesterday words used by
        /// GetCallShowInfo.
        /// </summary>
        private void numericUpDownTime_Leave(object sender, EventArgs e)
        {
            if (lastupdatetime.Trim() != string.Empty)
            {
                try
                {
                    DateTime n = DateTime.Parse(lastupdatetime.Trim()).AddHours((double)numericUpDownTime.Value);
                    lblNextUpdate.Text = String.Format(ndResource.Language.GetString("Setting.Label.NextUpdate"), n.ToString());
                }
                catch
                {
                }
            }
        }
        private void lblUpdate_Click(object sender, EventArgs e)
        {
            // The update dialog comes from CallShowUpdateManager.GetInstance with the device and
            // resource interfaces.
            CallShowUpdateManager updateDialog = CallShowUpdateManager.GetInstance(ndMobile, ndResource);
            // Manual start position keeps the fixed location of 2000, 2000 from being overridden.
            // With ShowInTaskbar off, the window gets no taskbar button.
            updateDialog.Location = new Point(2000, 2000);
            updateDialog.StartPosition = FormStartPosition.Manual;
            updateDialog.ShowInTaskbar = false;
            updateDialog.Show();

            // UpdateNow is called only after Show, on the dialog that was just shown.
            updateDialog.UpdateNow();
        }
    }
}
