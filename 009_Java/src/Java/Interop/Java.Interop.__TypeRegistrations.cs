/*
 * Registers a resolver with TypeManager that maps Java class names in one package to managed
 * types. The package's mapping table is built on the first lookup and kept in a static field;
 * Lookup then asks LookupTypeMapping for the managed type name and passes it to
 * System.Type.GetType.
 */
namespace Java.Interop {
	internal class __TypeRegistrations {

		static string [] package_com_meldevel_timessquare_mappings;

		public static void RegisterPackages ()
		{
			TypeManager.RegisterPackages (
					new string[]{"com/meldevel/timessquare"},
					new System.Converter<string,System.Type> [] {
						lookup_com_meldevel_timessquare_package}
			);
		}

		static System.Type Lookup (string[] mappings, string javaType)
		{
			var t = TypeManager.LookupTypeMapping (mappings, javaType);
			// A name with no mapping yields null here instead of reaching GetType.
			if (t == null) {
				return null;
			}
			return System.Type.GetType (t);
		}

		static System.Type lookup_com_meldevel_timessquare_package (string klass)
		{
			if (package_com_meldevel_timessquare_mappings == null) {
				// Each entry pairs a Java name, using $ for nested classes, with the managed name
				// after the colon, using / for nested types.
				package_com_meldevel_timessquare_mappings = new string[] {
"com/meldevel/timessquare/BuildConfig:Square.TimesSquare.BuildConfig",
"com/meldevel/timessquare/CalendarCellView:Square.TimesSquare.CalendarCellView",
"com/meldevel/timessquare/CalendarPickerView:Square.TimesSquare.CalendarPickerView",
"com/meldevel/timessquare/CalendarPickerView$FluentInitializer:Square.TimesSquare.CalendarPickerView/FluentInitializer",
"com/meldevel/timessquare/CalendarPickerView$SelectionMode:Square.TimesSquare.CalendarPickerView/SelectionMode",
"com/meldevel/timessquare/DefaultDayViewAdapter:Square.TimesSquare.DefaultDayViewAdapter",
"com/meldevel/timessquare/RangeState:Square.TimesSquare.RangeState"
				};
			}
			return Lookup (package_com_meldevel_timessquare_mappings, klass);
		}

	}
}
