#pragma warning disable 1591
// Made by Resources/designer.py from the resources (aapt's R.java); do not edit.

namespace SPOT.Mobile.Client.Android
{
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("aapt", "1")]
	public partial class Resource
	{
		public partial class Attribute
		{
		}

		public partial class Id
		{
			public const int header_app = 0x7f050000;
			public const int header_app_back = 0x7f050001;
			public const int header_app_right = 0x7f050003;
			public const int header_app_right_image = 0x7f050004;
			public const int header_app_title = 0x7f050002;
		}

		public partial class Layout
		{
			public const int header_app = 0x7f020000;
		}

		public partial class String
		{
			public const int application_name = 0x7f030000;
			public const int error = 0x7f030001;
			public const int pickup_widget_name = 0x7f030002;
		}

		public partial class Style
		{
			public const int MyTheme_Base = 0x7f040000;
			public const int MyThemeNoTitle = 0x7f040001;
		}
	}
}
#pragma warning restore 1591
