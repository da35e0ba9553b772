#pragma warning disable 1591

namespace solvaRa.Droid {
    
    
    /// <summary>
    ///  Class containing all compile-time generated identifiers for resources contained
    ///  in the APK.
    ///  </summary>
    public partial class Resource {
        
        public partial class Drawable {
            
            // aapt resource value: 0x7f080000
            public const int googlepayButton_Google_V2 = 2131230720;
            
            static Drawable() {
                global::Android.Runtime.ResourceIdManager.UpdateIdValues();
            }
            
            private Drawable() {
            }
        }
        
        public partial class Layout {
            
            // aapt resource value: 0x7f0b0000
            public const int Tabbar = 2131427328;
            
            // aapt resource value: 0x7f0b0001
            public const int Toolbar = 2131427329;
            
            static Layout() {
                global::Android.Runtime.ResourceIdManager.UpdateIdValues();
            }
            
            private Layout() {
            }
        }
        
        public partial class Style {
            
            // aapt resource value: 0x7f100000
            public const int MainTheme = 2131755008;
        }
        
        public partial class Styleable {
            
            private Styleable() {
            }
        }
        
        public class Xml {
            
            // aapt resource value: 0x7f110000
            public const int image_share_filepaths = 2131820544;
            
            // aapt resource value: 0x7f110001
            public const int standalone_badge = 2131820545;
            
            // aapt resource value: 0x7f110002
            public const int standalone_badge_gravity_bottom_end = 2131820546;
            
            // aapt resource value: 0x7f110003
            public const int standalone_badge_gravity_bottom_start = 2131820547;
            
            // aapt resource value: 0x7f110004
            public const int standalone_badge_gravity_top_start = 2131820548;
            
            // aapt resource value: 0x7f110005
            public const int standalone_badge_offset = 2131820549;
            
            // aapt resource value: 0x7f110006
            public const int xamarin_essentials_fileprovider_file_paths = 2131820550;
            
            static Xml() {
                global::Android.Runtime.ResourceIdManager.UpdateIdValues();
            }
            
            private Xml() {
            }
        }
    }
}
#pragma warning restore 1591
