/*
 * Loads a UTF-8, tab-separated table of localized strings for an application name and the current
 * culture, then answers lookups from it. Init finds the file through GetLocalePath, reads each
 * line as a key and an Escape-unescaped value, and shows load errors in a message box. GetString
 * falls back to the default, or else to the key.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.Globalization;

namespace Setting
{
	// ローカライズ クラス★
	public class Localize
	{
		// ローカライズ リスト★
		private Dictionary< string, string > list;

		// コンストラクタ★
		public Localize( string appname )
		{
			Init( appname );
		}

		// エスケープ文字列('\t'、'\n')を、正規の文字に置き換え★
		public static string Escape( string str )
		{
			StringBuilder sb = new StringBuilder( str.Length );
			bool escape = false;

			// A backslash is held until the next character: \n becomes a newline, \t a tab and \\
			// one backslash. Any other pair keeps only the second character, and a trailing
			// backslash is dropped.
			foreach ( char c in str ) {
				if ( escape ) {
					switch ( c ) {
					case 'n':
						sb.Append( Environment.NewLine );
						break;
					case 't':
						sb.Append( '\t' );
						break;
					case '\\':
						sb.Append( '\\' );
						break;
					default:
						sb.Append( c );
						break;
					}
					escape = false;
				} else if ( c == '\\' ) {
					escape = true;
				} else {
					sb.Append( c );
				}
			}
			return sb.ToString();
		}

		// アプリケーション ディレクトリを取得★
		public static string AppDir
		{
			get
			{
				string s = Path.GetDirectoryName( Application.ExecutablePath );
				if ( !s.EndsWith( Path.DirectorySeparatorChar.ToString() ) ) { s += Path.DirectorySeparatorChar; }

				return s;
			}
		}

		// ロケールパスを取得★
		private string GetLocalePath( string name, string locale = null )
		{
			if ( locale == null ) { locale = lname; }

			string path = AppDir + "locale" + Path.DirectorySeparatorChar + name + "_" + locale + ".tsv";

			if ( !File.Exists( path ) ) {
				// A missing culture file, such as setting_fr-FR.tsv, is retried once with en-us.
				// If that file is also missing, the path is still returned and opening it fails in
				// Init.
				if ( locale != "en-us" ) { return GetLocalePath( name, "en-us" ); }
			}
			return path;
		}

		// ローカライズ リストを作成★
		private void Init( string appname )
		{
			// ローカライズ パスを取得★
			string path = GetLocalePath( appname );

			// ローカライズ リストを作成★
			list = new Dictionary< string, string >();

			// ローカライズ ファイルを開く★
			FileStream fs = null;
			try {
				fs = new FileStream( path, FileMode.Open, FileAccess.Read );

				// ローカライズ リストを登録★
				StreamReader sr = new StreamReader( fs, Encoding.UTF8 );
				string line;
				while ( ( line = sr.ReadLine() ) != null ) {
					string[] lr = line.Split( '\t' );
					// A line without a tab, or a repeated key, throws here. The catch then stops
					// loading but keeps earlier entries, so IsValid still returns true.
					list.Add( lr[ 0 ], Escape( lr[ 1 ] ) );
				}
			}
			catch( Exception e ) {
				MessageBox.Show( e.Message, "Localize Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
			}
			finally {
				// ファイルを閉じる★
				if ( fs != null ) { fs.Close(); }
			}
		}

		// ローカライズ リスト検査★
		public bool IsValid
		{
			get	{ return list != null; }
		}
		
		// ローカライズ文字列を取得★
		public string GetString( string key, string defval = null )
		{
			if ( list == null || !list.ContainsKey( key ) ) {
				if ( defval != null ) { return defval; }
				return key;
			}
			return list[ key ];
		}

		// ローカル名★
		static string lname = CultureInfo.CurrentCulture.Name;
	}
}
