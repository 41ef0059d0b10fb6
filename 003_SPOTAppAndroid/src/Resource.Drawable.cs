#pragma warning disable 1591

namespace SPOT.App.Android {
	public partial class Resource {
		
		/// <summary>Container for drawable resource IDs: the images the Forms pages name by file.</summary>
		public partial class Drawable {
			
			public const int back = 2131230720;
			
			public const int info = 2131230721;
			
			static Drawable() {
				global::Android.Runtime.ResourceIdManager.UpdateIdValues();
			}
			
			private Drawable() {
			}
		}
	}
}
#pragma warning restore 1591
