namespace Setting
{
	using System;
	using System.Text;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Drawing.Text;
	using System.Diagnostics;
	using System.IO;
	using Microsoft.Win32;

	partial class MainForm : Form
	{
		#region The Registry

		static readonly string LOOKTEXTREG = @"SOFTWARE\RENVIZA Software\LookText";

		// Thumbnail handler interface key
		const string IHANDLER = "{E357FCCD-A995-4576-B01F-234630154E96}";

		// Text thumbnail handler class
		const string THANDLER = "{267F48D2-4E09-43F5-9817-6B9510093535}";

		#endregion

		public MainForm()
		{
			InitializeComponent();

			// Set application icon
			Icon = Properties.Resources.icon;

			// Construct UI
			try	{
				// Labels are set before the sample file is read, so a missing sample.txt only
				// leaves the sample box empty.
				lz = new Localize( "setting" );
				Text = lz.GetString( "title" ) + " - " + lz.GetString( "setting" );
				grpThumb.Text = lz.GetString( "thumbnail" );
				lblFont.Text = lz.GetString( "font" );
				lblSample.Text = lz.GetString( "sample" );
				btnApply.Text = lz.GetString( "apply" );
				grpExt.Text = lz.GetString( "extension" );
				btnRegExt.Text = lz.GetString( "regext" );
				btnUnregExt.Text = lz.GetString( "unregext" );
				btnAttach.Text = lz.GetString( "attach" );
				btnDetach.Text = lz.GetString( "detach" );

				// Load sample text
				string path = Localize.AppDir + "sample.txt";
				txtSample.Text = File.ReadAllText( path );
			}
			catch( Exception ) { }

			// Initialize text font
			RegistryKey regKey = null;
			string font = Control.DefaultFont.Name;
			int size = 12;
			try {
				// Creates the key on first run; missing values fall back to the default font and
				// the control's 12 pt.
				regKey = Registry.CurrentUser.CreateSubKey( LOOKTEXTREG );
				font = (string) regKey.GetValue( "FontName", Control.DefaultFont.Name );
				size = (int) regKey.GetValue( "FontSize", (int) numFontSize.Value );
			}
			catch {
			}
			finally {
				if ( regKey != null ) { regKey.Close(); }
			}

			// Set font name
			InstalledFontCollection fonts = new InstalledFontCollection();
			int selected = 0;

			foreach ( FontFamily ff in fonts.Families ) {
				if ( ff.Name == "" ) { continue; }

				// The index is taken before Add so it matches the item's position; a saved font
				// that is not installed leaves the first entry selected.
				if ( ff.Name == font ) { selected = cmbFontName.Items.Count; }
				cmbFontName.Items.Add( ff.Name );
			}
			cmbFontName.SelectedIndex = selected;
			// Must lie within the control's 5 to 120 range, or the setter throws.
			numFontSize.Value = size;
			// Setting font and size fired the change handlers, which enabled Apply, though nothing
			// is unsaved yet.
			btnApply.Enabled = false;
		}

		// Sample text changed, invalidate sample text
		private void OnSampleChanged( object sender, EventArgs e )
		{ pctPreview.Invalidate(); }

		// Font changed
		private void OnFontNameChanged( object sender, EventArgs e )
		{
			btnApply.Enabled = true;

			// Redraw sample text
			pctPreview.Invalidate();
		}

		// Size changed
		private void OnFontSizeChanged( object sender, EventArgs e )
		{
			btnApply.Enabled = true;

			// Redraw sample text
			pctPreview.Invalidate();
		}

		// Draw sample text region
		private void OnPaintPreview( object sender, PaintEventArgs e )
		{
			Font font = new Font( cmbFontName.SelectedItem.ToString(), (int) numFontSize.Value, GraphicsUnit.Point );
			TextFormatFlags flags = TextFormatFlags.NoPrefix | TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak;

			// Write sample text
			TextRenderer.DrawText( e.Graphics, txtSample.Text, font, pctPreview.ClientRectangle, SystemColors.WindowText, flags );
			font.Dispose();
		}

		// Apply font name and font size to the registry
		private void OnClickApply( object sender, EventArgs e )
		{
			RegistryKey regKey = Registry.CurrentUser.CreateSubKey( LOOKTEXTREG );
			regKey.SetValue( "FontName", cmbFontName.SelectedItem.ToString(), RegistryValueKind.String );
			// Stored as a DWORD and read back as int by the constructor.
			regKey.SetValue( "FontSize", (uint) numFontSize.Value, RegistryValueKind.DWord );
			regKey.Close();
			btnApply.Enabled = false;
		}

		// Register text handler
		private void OnClickRegExt( object sender, EventArgs e )
		{
			RegisterExtension( true );
		}

		// Unregister text handler
		private void OnClickUnregExt( object sender, EventArgs e )
		{
			RegisterExtension( false );
		}

		// Register to text system
		private void RegisterExtension( bool reg )
		{
			string ext = txtExt.Text.ToLower();
			if ( ext.Length == 0 ) { return; }
			// E.g. "TXT" becomes ".txt".
			if ( ext[ 0 ] != '.' ) { ext = "." + ext; }

			RegistryKey regBase = null;
			string val;

			string path = string.Format( @"{0}\shellex\{1}", ext, IHANDLER );
			// Any registry error, including an absent key on unregister, is ignored.
			try {
				if ( reg ) {
					regBase = Registry.ClassesRoot.CreateSubKey( path );
					val = (string) regBase.GetValue( "" );
					// The previous handler is kept under "backup" so unregistering can restore it
					// instead of deleting the key; this handler itself, registered before, is not.
					if ( val != null && val != THANDLER ) { regBase.SetValue( "backup", val ); }
					regBase.SetValue( "", THANDLER );
				}
				else {
					regBase = Registry.ClassesRoot.OpenSubKey( path, true );
					val = (string) regBase.GetValue( "backup" );
					if ( !string.IsNullOrEmpty( val ) ) {
						regBase.SetValue( "", val );
						regBase.DeleteValue( "backup" );
					}
					else {
						// Without a backup the whole handler key is removed.
						Registry.ClassesRoot.DeleteSubKeyTree( path );
					}
				}
			}
			catch( Exception ) {
			}
			finally {
				if ( regBase != null ) { regBase.Close(); }
			}
		}

		// Register to system
		private void Register( bool reg )
		{
			// Picked by OS bitness, so 64-bit Windows gets the 64-bit DLL; the path is quoted for
			// spaces and regsvr32 runs without being awaited.
			string server = "LookText" + ( Environment.Is64BitOperatingSystem ? "64" : "32" ) + ".dll";
			string options = reg ? "" : "/u ";
			options += "\"" + Localize.AppDir + server + "\"";

			Process.Start( "regsvr32", options );
		}

		// Attach Look Look Font to system
		private void OnClickAttach( object sender, EventArgs e )
		{
			Register( true );
		}

		// Detach Look Look Font from system
		private void OnClickDetach( object sender, EventArgs e )
		{
			Register( false );
		}

		// Fanbox
		private void OnClickFanbox( object sender, EventArgs e )
		{
			Process.Start( "https://www.vendor.example/donate/" );
		}
	}
}
