#pragma warning disable 1591

namespace SPOT.App.Android {
    
    
    /// <summary>
    ///  Auto-generated class containing resource identifiers and inlined constants
    /// </summary>
    public partial class Resource {
        
        public partial class Style {
            
            static Style() {
                global::Android.Runtime.ResourceIdManager.UpdateIdValues();
            }
            
            private Style() {
            }
        }
    }
}
#pragma warning restore 1591
