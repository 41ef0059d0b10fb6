#pragma warning disable 1591

namespace SPOT.App.Android {
	public partial class Resource {
		
		/// <summary>Container for styleable resource IDs.</summary>
		public partial class Styleable {
			
			private Styleable() {
			}
		}
		/// <summary>Container for XML resource IDs.</summary>
		[System.CodeDom.Compiler.GeneratedCodeAttribute("Xamarin.Android.Build.Tasks", "13.1.0.5")]
		public partial class Xml {
			
			// aapt resource value: 0x7f100000
			public const int auto_backup_rules = 2131886080;
			
			// aapt resource value: 0x7f100001
			public const int chart_palettes_dark_selected = 2131886081;
			
			// aapt resource value: 0x7f100002
			public const int chart_palettes_default_dark = 2131886082;
			
			// aapt resource value: 0x7f100003
			public const int chart_palettes_default_light = 2131886083;
			
			// aapt resource value: 0x7f100004
			public const int chart_palettes_light_selected = 2131886084;
			
			// aapt resource value: 0x7f100005
			public const int file_paths = 2131886085;
			
			// aapt resource value: 0x7f100006
			public const int image_share_filepaths = 2131886086;
			
			// aapt resource value: 0x7f100007
			public const int standalone_badge = 2131886087;
			
			// aapt resource value: 0x7f100008
			public const int standalone_badge_gravity_bottom_end = 2131886088;
			
			// aapt resource value: 0x7f100009
			public const int standalone_badge_gravity_bottom_start = 2131886089;
			
			// aapt resource value: 0x7f10000a
			public const int standalone_badge_gravity_top_start = 2131886090;
			
			// aapt resource value: 0x7f10000b
			public const int standalone_badge_offset = 2131886091;
			
			// aapt resource value: 0x7f10000c
			public const int xamarin_essentials_fileprovider_file_paths = 2131886092;
			
			static Xml() {
				global::Android.Runtime.ResourceIdManager.UpdateIdValues();
			}
			
			private Xml() {
			}
		}
	}
}
#pragma warning restore 1591
