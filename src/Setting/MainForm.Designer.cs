namespace Setting
{
	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Drawing.Text;
	using Microsoft.Win32;
	
	partial class MainForm
	{
		// 言語リソース★
		Localize	lz;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if ( disposing && ( components != null ) ) {
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lblFont = new System.Windows.Forms.Label();
			this.cmbFontName = new System.Windows.Forms.ComboBox();
			this.numFontSize = new System.Windows.Forms.NumericUpDown();
			this.label1 = new System.Windows.Forms.Label();
			this.lblSample = new System.Windows.Forms.Label();
			this.txtExt = new System.Windows.Forms.TextBox();
			this.btnRegExt = new System.Windows.Forms.Button();
			this.btnUnregExt = new System.Windows.Forms.Button();
			this.btnAttach = new System.Windows.Forms.Button();
			this.btnApply = new System.Windows.Forms.Button();
			this.btnDetach = new System.Windows.Forms.Button();
			this.grpThumb = new System.Windows.Forms.GroupBox();
			this.txtSample = new System.Windows.Forms.TextBox();
			this.pctPreview = new System.Windows.Forms.PictureBox();
			this.grpExt = new System.Windows.Forms.GroupBox();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.numFontSize)).BeginInit();
			this.grpThumb.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pctPreview)).BeginInit();
			this.grpExt.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// lblFont
			// 
			this.lblFont.Location = new System.Drawing.Point(10, 20);
			this.lblFont.Name = "lblFont";
			this.lblFont.Size = new System.Drawing.Size(70, 20);
			this.lblFont.TabIndex = 0;
			this.lblFont.Text = "Font";
			this.lblFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// cmbFontName
			// 
			this.cmbFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbFontName.FormattingEnabled = true;
			this.cmbFontName.Location = new System.Drawing.Point(80, 20);
			this.cmbFontName.Name = "cmbFontName";
			this.cmbFontName.Size = new System.Drawing.Size(130, 20);
			this.cmbFontName.TabIndex = 1;
			this.cmbFontName.SelectedIndexChanged += new System.EventHandler(this.OnFontNameChanged);
			// 
			// numFontSize
			// 
			this.numFontSize.Location = new System.Drawing.Point(210, 20);
			this.numFontSize.Maximum = new decimal(new int[] {
            120,
            0,
            0,
            0});
			this.numFontSize.Minimum = new decimal(new int[] {
            5,
            0,
            0,
            0});
			this.numFontSize.Name = "numFontSize";
			this.numFontSize.Size = new System.Drawing.Size(50, 19);
			this.numFontSize.TabIndex = 2;
			this.numFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numFontSize.Value = new decimal(new int[] {
            12,
            0,
            0,
            0});
			this.numFontSize.ValueChanged += new System.EventHandler(this.OnFontSizeChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(260, 20);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(22, 20);
			this.label1.TabIndex = 3;
			this.label1.Text = "pt";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblSample
			// 
			this.lblSample.Location = new System.Drawing.Point(10, 50);
			this.lblSample.Name = "lblSample";
			this.lblSample.Size = new System.Drawing.Size(70, 20);
			this.lblSample.TabIndex = 4;
			this.lblSample.Text = "Sample";
			this.lblSample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// txtExt
			// 
			this.txtExt.Location = new System.Drawing.Point(10, 20);
			this.txtExt.Name = "txtExt";
			this.txtExt.Size = new System.Drawing.Size(40, 19);
			this.txtExt.TabIndex = 0;
			this.txtExt.Text = "txt";
			// 
			// btnRegExt
			// 
			this.btnRegExt.Location = new System.Drawing.Point(70, 20);
			this.btnRegExt.Name = "btnRegExt";
			this.btnRegExt.Size = new System.Drawing.Size(70, 20);
			this.btnRegExt.TabIndex = 1;
			this.btnRegExt.Text = "Register";
			this.btnRegExt.UseVisualStyleBackColor = true;
			this.btnRegExt.Click += new System.EventHandler(this.OnClickRegExt);
			// 
			// btnUnregExt
			// 
			this.btnUnregExt.Location = new System.Drawing.Point(140, 20);
			this.btnUnregExt.Name = "btnUnregExt";
			this.btnUnregExt.Size = new System.Drawing.Size(70, 20);
			this.btnUnregExt.TabIndex = 2;
			this.btnUnregExt.Text = "Unregister";
			this.btnUnregExt.UseVisualStyleBackColor = true;
			this.btnUnregExt.Click += new System.EventHandler(this.OnClickUnregExt);
			// 
			// btnAttach
			// 
			this.btnAttach.Location = new System.Drawing.Point(380, 260);
			this.btnAttach.Name = "btnAttach";
			this.btnAttach.Size = new System.Drawing.Size(140, 20);
			this.btnAttach.TabIndex = 2;
			this.btnAttach.Text = "Attach to system";
			this.btnAttach.UseVisualStyleBackColor = true;
			this.btnAttach.Click += new System.EventHandler(this.OnClickAttach);
			// 
			// btnApply
			// 
			this.btnApply.Enabled = false;
			this.btnApply.Location = new System.Drawing.Point(60, 200);
			this.btnApply.Name = "btnApply";
			this.btnApply.Size = new System.Drawing.Size(200, 20);
			this.btnApply.TabIndex = 6;
			this.btnApply.Text = "Apply";
			this.btnApply.UseVisualStyleBackColor = true;
			this.btnApply.Click += new System.EventHandler(this.OnClickApply);
			// 
			// btnDetach
			// 
			this.btnDetach.Location = new System.Drawing.Point(380, 280);
			this.btnDetach.Name = "btnDetach";
			this.btnDetach.Size = new System.Drawing.Size(140, 20);
			this.btnDetach.TabIndex = 3;
			this.btnDetach.Text = "Detach to system";
			this.btnDetach.UseVisualStyleBackColor = true;
			this.btnDetach.Click += new System.EventHandler(this.OnClickDetach);
			// 
			// grpThumb
			// 
			this.grpThumb.Controls.Add(this.txtSample);
			this.grpThumb.Controls.Add(this.lblFont);
			this.grpThumb.Controls.Add(this.cmbFontName);
			this.grpThumb.Controls.Add(this.numFontSize);
			this.grpThumb.Controls.Add(this.btnApply);
			this.grpThumb.Controls.Add(this.label1);
			this.grpThumb.Controls.Add(this.lblSample);
			this.grpThumb.Controls.Add(this.pctPreview);
			this.grpThumb.Location = new System.Drawing.Point(10, 10);
			this.grpThumb.Name = "grpThumb";
			this.grpThumb.Size = new System.Drawing.Size(510, 230);
			this.grpThumb.TabIndex = 0;
			this.grpThumb.TabStop = false;
			this.grpThumb.Text = "Thumbnail";
			// 
			// txtSample
			// 
			this.txtSample.Location = new System.Drawing.Point(80, 50);
			this.txtSample.Multiline = true;
			this.txtSample.Name = "txtSample";
			this.txtSample.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.txtSample.Size = new System.Drawing.Size(210, 140);
			this.txtSample.TabIndex = 5;
			this.txtSample.TextChanged += new System.EventHandler(this.OnSampleChanged);
			// 
			// pctPreview
			// 
			this.pctPreview.BackColor = System.Drawing.Color.White;
			this.pctPreview.Location = new System.Drawing.Point(300, 20);
			this.pctPreview.Name = "pctPreview";
			this.pctPreview.Size = new System.Drawing.Size(200, 200);
			this.pctPreview.TabIndex = 5;
			this.pctPreview.TabStop = false;
			this.pctPreview.Paint += new System.Windows.Forms.PaintEventHandler(this.OnPaintPreview);
			// 
			// grpExt
			// 
			this.grpExt.Controls.Add(this.txtExt);
			this.grpExt.Controls.Add(this.btnUnregExt);
			this.grpExt.Controls.Add(this.btnRegExt);
			this.grpExt.Location = new System.Drawing.Point(10, 250);
			this.grpExt.Name = "grpExt";
			this.grpExt.Size = new System.Drawing.Size(220, 50);
			this.grpExt.TabIndex = 1;
			this.grpExt.TabStop = false;
			this.grpExt.Text = "Extension";
			// 
			// pictureBox1
			// 
			this.pictureBox1.BackgroundImage = global::Setting.Properties.Resources.donate;
			this.pictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
			this.pictureBox1.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pictureBox1.Location = new System.Drawing.Point(70, 310);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(400, 60);
			this.pictureBox1.TabIndex = 5;
			this.pictureBox1.TabStop = false;
			this.pictureBox1.Click += new System.EventHandler(this.OnClickFanbox);
			// 
			// MainForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(531, 381);
			this.Controls.Add(this.pictureBox1);
			this.Controls.Add(this.grpExt);
			this.Controls.Add(this.grpThumb);
			this.Controls.Add(this.btnDetach);
			this.Controls.Add(this.btnAttach);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.Name = "MainForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Look Look Font - Setting";
			((System.ComponentModel.ISupportInitialize)(this.numFontSize)).EndInit();
			this.grpThumb.ResumeLayout(false);
			this.grpThumb.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pctPreview)).EndInit();
			this.grpExt.ResumeLayout(false);
			this.grpExt.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

		private Label lblFont;
		private ComboBox cmbFontName;
		private NumericUpDown numFontSize;
		private Label label1;
		private Label lblSample;
		private PictureBox pctPreview;
		private TextBox txtExt;
		private Button btnRegExt;
		private Button btnUnregExt;
		private Button btnAttach;
		private Button btnApply;
		private Button btnDetach;
		private GroupBox grpThumb;
		private GroupBox grpExt;
		private TextBox txtSample;
		private PictureBox pictureBox1;
	}
}
