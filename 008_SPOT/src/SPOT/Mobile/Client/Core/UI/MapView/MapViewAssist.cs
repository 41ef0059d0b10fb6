/*
 * Gives a map height from its width: half below 600, a third from 600 up, so 900 gives 300.
 */
namespace SPOT.Mobile.Client.Core.UI.MapView
{
    public class MapViewAssist
    {
        public static float GetMapHeightAsAFunctionOfWidth(float width)
        {
            // Zero or negative widths return -1 instead of a height.
            if (width <= 0)
                return -1;

            if (width < 600)
                return width / 2;

            return width / 3;
        }
    }
}
