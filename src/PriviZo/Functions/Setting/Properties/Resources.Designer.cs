namespace PriviZo.Functions.Setting.Properties {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("PriviZo.Functions.Setting.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static System.Drawing.Bitmap icon_Setting {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("icon_Setting", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap close {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("close", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap close_d {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("close_d", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap close_h {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("close_h", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap minimize {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("minimize", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap minimize_d {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("minimize_d", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap minimize_h {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("minimize_h", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap btn {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("btn", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap btn_d {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("btn_d", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap btn_h {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("btn_h", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap button2 {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("button2", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap button2_d {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("button2_d", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap button2_h {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("button2_h", resourceCulture))); }
        }

        internal static System.Drawing.Bitmap background_white {
            get { return ((System.Drawing.Bitmap)(ResourceManager.GetObject("background_white", resourceCulture))); }
        }
    }
}
