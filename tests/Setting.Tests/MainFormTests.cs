/*
 * These xUnit tests drive the font settings window and its Localize text loader. Each test builds
 * a MainForm through Open, which records the form so Dispose can free it. The constructor and
 * Dispose both delete the LookText key under HKEY_CURRENT_USER and the .lltest key under
 * HKEY_CLASSES_ROOT, so each test starts and ends without them. Find and Click reach controls by
 * name anywhere in the form, and some tests Show the form before painting or clicking. The tests
 * check the locale texts, preview repaints, Apply saving to the registry, extension handler
 * registration with its backup, regsvr32 launches, and Localize escaping and file lookup.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;

namespace Setting.Tests
{
	// MainForm as Program.Main creates it, run from the folder that holds the exe's locale files.
	public class MainFormTests : IDisposable
	{
		/// <summary>
		/// Apply writes FontName and FontSize under this key, and a new MainForm reads them back,
		/// as the Apply test shows.
		/// </summary>
		const string LookTextKey = @"SOFTWARE\RENVIZA Software\LookText";
		/// <summary>
		/// The handler subkey of the test's own extension; register writes its default value, and
		/// the earlier default is kept in its backup value.
		/// </summary>
		const string HandlerKey = @".lltest\shellex\{E357FCCD-A995-4576-B01F-234630154E96}";
		/// <summary>
		/// The default value that register writes into the handler key.
		/// </summary>
		const string TextHandler = "{267F48D2-4E09-43F5-9817-6B9510093535}";
		readonly List<Form> forms = new List<Form>();

		public MainFormTests()
		{
			// With false, a missing key raises no error; clearing here also covers keys left by a
			// run that ended before Dispose.
			Registry.CurrentUser.DeleteSubKeyTree( LookTextKey, false );
			Registry.ClassesRoot.DeleteSubKeyTree( ".lltest", false );
		}

		/// <summary>
		/// xUnit calls this after each test because the class is IDisposable.
		/// </summary>
		public void Dispose()
		{
			foreach ( Form f in forms ) { f.Dispose(); }
			Registry.CurrentUser.DeleteSubKeyTree( LookTextKey, false );
			Registry.ClassesRoot.DeleteSubKeyTree( ".lltest", false );
		}

		MainForm Open()
		{
			MainForm form = new MainForm();
			forms.Add( form );
			return form;
		}

		/// <summary>
		/// Searches child controls too; [0] throws when no control has that name, and the cast
		/// throws when it has another type.
		/// </summary>
		static T Find< T >( Form form, string name ) where T : Control
		{ return (T) form.Controls.Find( name, true )[ 0 ]; }

		static void Click( Form form, string name )
		{ Find< Button >( form, name ).PerformClick(); }

		/// <summary>
		/// For "probe_en-us" this gives Localize.AppDir + "locale", the platform separator and
		/// "probe_en-us.tsv".
		/// </summary>
		static string LocalePath( string name )
		{ return Localize.AppDir + "locale" + Path.DirectorySeparatorChar + name + ".tsv"; }

		[Fact]
		public void Opens_with_locale_labels_and_the_sample_text()
		{
			MainForm form = Open();

			Assert.Equal( "Look Look Font - Setting", form.Text );
			Assert.Equal( "Font", Find< Label >( form, "lblFont" ).Text );
			Assert.Equal( "Detach to system", Find< Button >( form, "btnDetach" ).Text );
			Assert.Equal( File.ReadAllText( Localize.AppDir + "sample.txt" ), Find< TextBox >( form, "txtSample" ).Text );
			// Apply stays disabled until the font or the size changes.
			Assert.False( Find< Button >( form, "btnApply" ).Enabled );
		}

		[Fact]
		public void Without_the_locale_file_shows_the_error_and_the_keys()
		{
			string dir = Localize.AppDir + "locale";
			// Without the locale folder Localize fails; the finally moves it back so later tests
			// find it.
			Directory.Move( dir, dir + ".away" );
			try {
				MainForm form = null;
				// The form is assigned inside the lambda, and exactly one "Localize Error" box
				// must have been closed.
				Assert.Equal( 1, OpenWindows.Closing( "Localize Error", () => form = Open() ) );
				forms.Add( form );
				// With no texts loaded, the keys themselves show, in lower case.
				Assert.Equal( "title - setting", form.Text );
				Assert.Equal( "font", Find< Label >( form, "lblFont" ).Text );
			}
			finally { Directory.Move( dir + ".away", dir ); }
		}

		[Fact]
		public void Choosing_a_font_or_size_redraws_the_preview_and_enables_apply()
		{
			MainForm form = Open();
			form.Show();
			PictureBox preview = Find< PictureBox >( form, "pctPreview" );
			int paints = 0;
			preview.Paint += delegate { paints++; };
			// Update lets the first paint finish so that resetting paints counts only the repaint
			// caused by the change.
			preview.Update();
			paints = 0;

			ComboBox fonts = Find< ComboBox >( form, "cmbFontName" );
			fonts.SelectedIndex = fonts.Items.Count - 1;
			preview.Update();
			Assert.True( paints > 0 );
			Assert.True( Find< Button >( form, "btnApply" ).Enabled );

			// Applying first disables the button again, so the later check proves the size change
			// alone enables it.
			Click( form, "btnApply" );
			paints = 0;
			Find< NumericUpDown >( form, "numFontSize" ).Value = 30;
			preview.Update();
			Assert.True( paints > 0 );
			Assert.True( Find< Button >( form, "btnApply" ).Enabled );
		}

		[Fact]
		public void Apply_saves_the_font_and_the_next_start_selects_it()
		{
			MainForm form = Open();
			form.Show();
			ComboBox fonts = Find< ComboBox >( form, "cmbFontName" );
			fonts.SelectedIndex = fonts.Items.Count - 1;
			string font = (string) fonts.SelectedItem;
			Find< NumericUpDown >( form, "numFontSize" ).Value = 20;

			Click( form, "btnApply" );

			Assert.False( Find< Button >( form, "btnApply" ).Enabled );
			using ( RegistryKey key = Registry.CurrentUser.OpenSubKey( LookTextKey ) ) {
				Assert.Equal( font, key.GetValue( "FontName" ) );
				// The size is stored as an integer value, not as text.
				Assert.Equal( 20, key.GetValue( "FontSize" ) );
			}
			MainForm next = Open();
			Assert.Equal( font, Find< ComboBox >( next, "cmbFontName" ).SelectedItem );
			// NumericUpDown.Value is a decimal, hence 20m.
			Assert.Equal( 20m, Find< NumericUpDown >( next, "numFontSize" ).Value );
			Assert.False( Find< Button >( next, "btnApply" ).Enabled );
		}

		[Fact]
		public void Register_keeps_the_previous_handler_and_unregister_restores_it()
		{
			// An earlier handler already registered for the extension, which register must keep.
			using ( RegistryKey key = Registry.ClassesRoot.CreateSubKey( HandlerKey ) ) { key.SetValue( "", "{OLD}" ); }
			MainForm form = Open();
			form.Show();
			// Upper case with a dot here and lower case without one in the next test: both must
			// reach the .lltest key.
			Find< TextBox >( form, "txtExt" ).Text = ".LLTEST";

			// A second click finds this handler already there and keeps the backup as it is.
			Click( form, "btnRegExt" );
			Click( form, "btnRegExt" );
			using ( RegistryKey key = Registry.ClassesRoot.OpenSubKey( HandlerKey ) ) {
				Assert.Equal( TextHandler, key.GetValue( "" ) );
				Assert.Equal( "{OLD}", key.GetValue( "backup" ) );
			}

			// Unregister puts the backup back as the default value and removes the backup value.
			Click( form, "btnUnregExt" );
			using ( RegistryKey key = Registry.ClassesRoot.OpenSubKey( HandlerKey ) ) {
				Assert.Equal( "{OLD}", key.GetValue( "" ) );
				Assert.Null( key.GetValue( "backup" ) );
			}
		}

		[Fact]
		public void Unregister_without_a_backup_removes_the_handler_key()
		{
			MainForm form = Open();
			form.Show();
			Find< TextBox >( form, "txtExt" ).Text = "lltest";

			Click( form, "btnRegExt" );
			using ( RegistryKey key = Registry.ClassesRoot.OpenSubKey( HandlerKey ) ) {
				Assert.Equal( TextHandler, key.GetValue( "" ) );
				Assert.Null( key.GetValue( "backup" ) );
			}

			Click( form, "btnUnregExt" );
			// With no backup, unregister removes the whole handler key.
			Assert.Null( Registry.ClassesRoot.OpenSubKey( HandlerKey ) );

			// An empty extension box is passed over, with no error.
			Find< TextBox >( form, "txtExt" ).Text = "";
			Click( form, "btnRegExt" );
			Click( form, "btnUnregExt" );
		}

		[Fact]
		public void A_partial_repaint_draws_the_preview_as_a_full_one_does()
		{
			MainForm form = Open();
			form.Show();
			PictureBox preview = Find< PictureBox >( form, "pctPreview" );
			// Runs from (8, 8) to the preview's right and bottom edges: for a 200 by 100 preview
			// it is 192 by 92, leaving out an 8-pixel strip at the top and the left.
			Rectangle corner = new Rectangle( 8, 8, preview.Width - 8, preview.Height - 8 );
			Bitmap full = PaintPreview( preview, preview.ClientRectangle ), part = PaintPreview( preview, corner );

			// Only pixels inside the clip are compared, since outside it the partial bitmap stays
			// white.
			for ( int x = corner.Left; x < corner.Right; x++ )
				for ( int y = corner.Top; y < corner.Bottom; y++ )
					Assert.Equal( full.GetPixel( x, y ), part.GetPixel( x, y ) );
		}

		// The preview's Paint event, raised as Windows raises it for the clip rectangle, drawn into a bitmap.
		static Bitmap PaintPreview( PictureBox preview, Rectangle clip )
		{
			Bitmap bitmap = new Bitmap( preview.Width, preview.Height );
			using ( Graphics g = Graphics.FromImage( bitmap ) ) {
				// Both bitmaps start white so that undrawn pixels compare equal.
				g.Clear( Color.White );
				g.SetClip( clip );
				// OnPaint is protected, so it is called by reflection; the call still reaches
				// PictureBox's override, which raises the Paint event that MainForm handles.
				typeof( Control ).GetMethod( "OnPaint", BindingFlags.NonPublic | BindingFlags.Instance ).Invoke( preview, new object[] { new PaintEventArgs( g, clip ) } );
			}
			return bitmap;
		}

		[Fact]
		public void Attach_and_detach_start_regsvr32_with_the_handler_dll()
		{
			// A recording regsvr32 first on PATH stands where the system's would be.
			string dir = Path.Combine( Path.GetTempPath(), Guid.NewGuid().ToString() );
			Directory.CreateDirectory( dir );
			string log = Path.Combine( dir, "log" );
			// A shell script that appends its arguments, one call per line, to the log; chmod then
			// makes it executable.
			File.WriteAllText( Path.Combine( dir, "regsvr32" ), "#!/bin/sh\necho \"$@\" >> '" + log + "'\n" );
			System.Diagnostics.Process.Start( "chmod", "+x " + Path.Combine( dir, "regsvr32" ) ).WaitForExit();
			string path = Environment.GetEnvironmentVariable( "PATH" );
			Environment.SetEnvironmentVariable( "PATH", dir + Path.PathSeparator + path );
			try {
				MainForm form = Open();
				form.Show();
				Click( form, "btnAttach" );
				Click( form, "btnDetach" );

				// The expected DLL name follows the operating system's bitness, LookText64.dll or
				// LookText32.dll.
				string dll = Localize.AppDir + "LookText" + ( Environment.Is64BitOperatingSystem ? "64" : "32" ) + ".dll";
				// regsvr32 runs as separate processes, so this polls up to 100 times 100 ms for
				// both lines.
				for ( int i = 0; i < 100 && ( !File.Exists( log ) || File.ReadAllLines( log ).Length < 2 ); i++ ) { Thread.Sleep( 100 ); }
				// Sorting by length puts the plain path before "/u " plus the path, whichever
				// process wrote first.
				string[] calls = File.ReadAllLines( log ).OrderBy( c => c.Length ).ToArray();
				Assert.Equal( new[] { dll, "/u " + dll }, calls );
			}
			finally {
				Environment.SetEnvironmentVariable( "PATH", path );
				Directory.Delete( dir, true );
			}
		}

		[Fact]
		public void Escape_turns_backslash_sequences_into_characters()
		{
			// \n becomes Environment.NewLine, \t a tab and \\ one backslash.
			Assert.Equal( "a" + Environment.NewLine + "b\tc\\d", Localize.Escape( @"a\nb\tc\\d" ) );
			// An unknown escape drops the backslash and keeps the character.
			Assert.Equal( "xq", Localize.Escape( @"x\q" ) );
			// A backslash at the end is dropped.
			Assert.Equal( "end", Localize.Escape( "end\\" ) );
		}

		[Fact]
		public void The_culture_file_is_read_before_the_en_us_fallback()
		{
			string culture = System.Globalization.CultureInfo.CurrentCulture.Name;
			string own = LocalePath( "probe_" + culture ), fallback = LocalePath( "probe_en-us" );
			File.WriteAllText( fallback, "word\tfallback\n" );
			try {
				// Only the en-us file exists here, so its text is read.
				Assert.Equal( "fallback", new Localize( "probe" ).GetString( "word" ) );
				if ( culture != "en-us" ) {
					File.WriteAllText( own, "word\town\n" );
					Assert.Equal( "own", new Localize( "probe" ).GetString( "word" ) );
				}
				// A missing key gives the default passed as the second argument.
				Assert.Equal( "given", new Localize( "probe" ).GetString( "missing", "given" ) );
			}
			finally {
				// File.Delete raises no error for a file that was never written.
				File.Delete( own );
				File.Delete( fallback );
			}
		}

		[Fact]
		public void A_line_without_a_tab_stops_loading_and_keeps_earlier_entries()
		{
			string path = LocalePath( "broken_en-us" );
			File.WriteAllText( path, "first\tone\nno tab here\nlast\tthree\n" );
			try {
				Localize lz = null;
				// The line with no tab raises one "Localize Error" box.
				Assert.Equal( 1, OpenWindows.Closing( "Localize Error", () => lz = new Localize( "broken" ) ) );
				Assert.Equal( "one", lz.GetString( "first" ) );
				// "last" comes back as its own key, not "three": the entry after the bad line was
				// never loaded, and a missing key gives the key.
				Assert.Equal( "last", lz.GetString( "last" ) );
			}
			finally { File.Delete( path ); }
		}
	}
}
