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

		public partial class Dimension
		{
			public const int TableEntryOuterPadding = 0x7f050001;
			public const int body_margin = 0x7f050000;
			public const int item_divider_height = 0x7f050003;
			public const int item_title_height = 0x7f050002;
			public const int listview_last_item_padding = 0x7f050004;
		}

		public partial class Drawable
		{
			public const int number_picker_selection_divider = 0x7f020000;
		}

		public partial class Id
		{
			public const int CollectionPageIndicator = 0x7f080083;
			public const int Content = 0x7f080082;
			public const int ContentView = 0x7f08006e;
			public const int FragmentContainer = 0x7f080057;
			public const int LL_Locker = 0x7f08008b;
			public const int LL_OrderDetail_Label_BG = 0x7f080086;
			public const int LL_Order_Detail = 0x7f080089;
			public const int LL_Order_Payment_Container = 0x7f08008a;
			public const int LayoutRoot = 0x7f08005f;
			public const int ListView = 0x7f0800bc;
			public const int LockerDropOff = 0x7f08006f;
			public const int LockerSelectBankFragment1 = 0x7f080071;
			public const int LvOrders = 0x7f08002f;
			public const int ProfileFragment = 0x7f0800ad;
			public const int SeparatorAddress = 0x7f080042;
			public const int SeparatorCreditCard = 0x7f08004e;
			public const int StoreAddress = 0x7f0800c3;
			public const int StoreContact = 0x7f0800c2;
			public const int StoreName = 0x7f0800c0;
			public const int StorePhone = 0x7f0800c4;
			public const int TV_OrderDetail_Delivery = 0x7f080085;
			public const int TV_OrderDetail_Footer_Enviro = 0x7f080093;
			public const int TV_OrderDetail_Footer_EnviroAmount = 0x7f080094;
			public const int TV_OrderDetail_Footer_PCSCount = 0x7f080090;
			public const int TV_OrderDetail_Footer_SubTotal = 0x7f080091;
			public const int TV_OrderDetail_Footer_SubTotalAmount = 0x7f080092;
			public const int TV_OrderDetail_Footer_Tax = 0x7f080096;
			public const int TV_OrderDetail_Footer_TaxAmount = 0x7f080097;
			public const int TV_OrderDetail_Footer_Total = 0x7f080099;
			public const int TV_OrderDetail_Footer_TotalAmount = 0x7f08009a;
			public const int TV_OrderDetail_Header_Price = 0x7f080088;
			public const int TV_OrderDetail_Header_ProductDetails = 0x7f080087;
			public const int TV_OrderDetail_LockerBank = 0x7f08008d;
			public const int TV_OrderDetail_LockerHeader = 0x7f08008c;
			public const int TV_OrderDetail_LockerNumber = 0x7f08008e;
			public const int TV_OrderDetail_LockerPIN = 0x7f08008f;
			public const int TV_OrderDetail_Payment_CardNum = 0x7f08009e;
			public const int TV_OrderDetail_Payment_DateTime = 0x7f08009c;
			public const int TV_OrderDetail_Payment_Header = 0x7f08009b;
			public const int TV_OrderDetail_Payment_Tender = 0x7f08009d;
			public const int TV_OrderDetail_Payment_Total = 0x7f08009f;
			public const int TV_OrderDetail_Payment_TotalAmount = 0x7f0800a0;
			public const int TableEntry_Header = 0x7f0800de;
			public const int TableEntry_Icon = 0x7f0800dd;
			public const int Table_Background = 0x7f0800dc;
			public const int V_onDrawer_listCategory_Footer_Title = 0x7f080095;
			public const int V_onDrawer_listCategory_Footer_Title1 = 0x7f080098;
			public const int ViewPage = 0x7f080084;
			public const int activityMasterRelativeLayout = 0x7f0800bd;
			public const int alertActionButton = 0x7f080022;
			public const int alertTitle = 0x7f08000f;
			public const int bSave = 0x7f0800ea;
			public const int btnAdd = 0x7f08002b;
			public const int btnNavigateAddUpdateCreditCard = 0x7f08007c;
			public const int btnOnMyWay = 0x7f08007f;
			public const int btnReadyDetail = 0x7f08007b;
			public const int btnSubmit = 0x7f08005b;
			public const int button = 0x7f0800f8;
			public const int callNowButton = 0x7f0800c6;
			public const int cardNumber = 0x7f08001a;
			public const int cardNumberTitle = 0x7f080019;
			public const int containerLinearLayout = 0x7f080070;
			public const int creditCard = 0x7f080016;
			public const int creditCards = 0x7f080021;
			public const int description = 0x7f0800a6;
			public const int directionsButton = 0x7f0800c7;
			public const int divider = 0x7f0800c8;
			public const int dividerOrderDetailGroup = 0x7f08000e;
			public const int etCreditCardBillingZip = 0x7f08002a;
			public const int etCreditCardExpiration = 0x7f080029;
			public const int etCreditCardNumber = 0x7f080027;
			public const int etInstructions = 0x7f08005a;
			public const int et_cleaning_instructions = 0x7f0800e8;
			public const int et_delivery_instructions = 0x7f0800e5;
			public const int et_pickup_instructions = 0x7f0800e2;
			public const int expirationMonth = 0x7f08001c;
			public const int expirationMonthTitle = 0x7f08001b;
			public const int expirationYear = 0x7f08001e;
			public const int expirationYearTitle = 0x7f08001d;
			public const int fragmentOnMyWay = 0x7f080081;
			public const int fragment_container = 0x7f08006d;
			public const int fragment_profile_button_billing_address = 0x7f080043;
			public const int fragment_profile_button_delivery_enable = 0x7f080044;
			public const int fragment_profile_button_edit_credit_card = 0x7f080050;
			public const int fragment_profile_button_instruction = 0x7f080055;
			public const int fragment_profile_button_notification = 0x7f080056;
			public const int fragment_profile_button_route_address = 0x7f080041;
			public const int fragment_profile_button_validate_address = 0x7f08003f;
			public const int fragment_profile_credit_card_icon = 0x7f080051;
			public const int fragment_profile_edit_address_1 = 0x7f080038;
			public const int fragment_profile_edit_address_2 = 0x7f080039;
			public const int fragment_profile_edit_city = 0x7f08003b;
			public const int fragment_profile_edit_email = 0x7f080037;
			public const int fragment_profile_edit_firstname = 0x7f080030;
			public const int fragment_profile_edit_lastname = 0x7f080031;
			public const int fragment_profile_edit_locker_pin = 0x7f08004b;
			public const int fragment_profile_edit_phonenumber = 0x7f080035;
			public const int fragment_profile_edit_service_type = 0x7f08004a;
			public const int fragment_profile_edit_state = 0x7f08003c;
			public const int fragment_profile_edit_suburb = 0x7f08003a;
			public const int fragment_profile_edit_zipcode = 0x7f08003e;
			public const int fragment_profile_linearlayout_address_button_container = 0x7f080040;
			public const int fragment_profile_linearlayout_credit_card_containter = 0x7f08004f;
			public const int fragment_profile_linearlayout_date = 0x7f080032;
			public const int fragment_profile_linearlayout_date_divider = 0x7f080034;
			public const int fragment_profile_linearlayout_service_type_divider = 0x7f080049;
			public const int fragment_profile_listview_credit_cards = 0x7f08004d;
			public const int fragment_profile_listview_preferences = 0x7f080054;
			public const int fragment_profile_relativelayout_route_type = 0x7f080045;
			public const int fragment_profile_route_type_icon = 0x7f080046;
			public const int fragment_profile_switch_CreditCardNotification = 0x7f080053;
			public const int fragment_profile_textview_CreditCardNotification = 0x7f080052;
			public const int fragment_profile_textview_credit_cards_Title = 0x7f08004c;
			public const int fragment_profile_textview_date = 0x7f080033;
			public const int fragment_profile_textview_phone_type = 0x7f080036;
			public const int fragment_profile_textview_route_type = 0x7f080048;
			public const int fragment_profile_textview_route_type_hint = 0x7f080047;
			public const int freecleaning_fragment = 0x7f08005d;
			public const int freecleaning_referral_fragment = 0x7f08005e;
			public const int fullScreenImageFragment = 0x7f080014;
			public const int giftCardDetailsFragment = 0x7f080061;
			public const int giftCardsFragment = 0x7f080060;
			public const int header_app = 0x7f080062;
			public const int header_app_back = 0x7f080063;
			public const int header_app_right = 0x7f080065;
			public const int header_app_right_image = 0x7f080066;
			public const int header_app_title = 0x7f080064;
			public const int holidayLL = 0x7f0800d2;
			public const int hoursheader = 0x7f0800cc;
			public const int hoursheaderclose = 0x7f0800cf;
			public const int hoursheaderday = 0x7f0800cd;
			public const int hoursheaderopen = 0x7f0800ce;
			public const int hourslist = 0x7f0800d0;
			public const int ivCreditCardNumber = 0x7f080028;
			public const int ivCreditCardTextField = 0x7f080026;
			public const int ivLogo = 0x7f08002c;
			public const int layout_Profile = 0x7f0800ac;
			public const int lblDateHeader = 0x7f0800a2;
			public const int lblIWillBeThereIn = 0x7f08007d;
			public const int lblInvoiceHeader = 0x7f0800a1;
			public const int lblOrderCount = 0x7f080075;
			public const int lblPriceHeader = 0x7f0800a3;
			public const int lblTotalDue = 0x7f080079;
			public const int lblTtems = 0x7f080077;
			public const int lblinvoice = 0x7f080074;
			public const int line_progress = 0x7f080003;
			public const int ll_OrderItemDetails = 0x7f08000a;
			public const int ll_cleaning_instructions = 0x7f0800e6;
			public const int ll_delivery_special_instructions = 0x7f0800e3;
			public const int ll_pickup_special_instructions = 0x7f0800e0;
			public const int ll_special_instructions_edit = 0x7f0800e9;
			public const int ll_special_instructions_view = 0x7f0800df;
			public const int lockerInstructionFragment = 0x7f080001;
			public const int lvCreditCards = 0x7f080025;
			public const int lvMenu = 0x7f08002e;
			public const int map = 0x7f0800bb;
			public const int mapContainer = 0x7f0800ba;
			public const int mapPin = 0x7f0800bf;
			public const int maponmyway = 0x7f080073;
			public const int menu_fragment = 0x7f080007;
			public const int message = 0x7f080011;
			public const int name = 0x7f0800a4;
			public const int notificationCnceled = 0x7f0800a5;
			public const int notificationGroupsListView = 0x7f0800ae;
			public const int npIWillBeThereIn = 0x7f08007e;
			public const int over_all_container = 0x7f080004;
			public const int pager_image = 0x7f0800ec;
			public const int pager_layer_bottom = 0x7f0800ee;
			public const int pager_layer_top = 0x7f0800eb;
			public const int pager_title = 0x7f0800ed;
			public const int progressBarHolder = 0x7f080002;
			public const int relLayoutContent = 0x7f080000;
			public const int relativeLayoutOnMyWay = 0x7f080080;
			public const int removeSearchEntry = 0x7f08001f;
			public const int right = 0x7f080018;
			public const int rlSelectUnittMain = 0x7f08006c;
			public const int root = 0x7f080005;
			public const int rootLayout = 0x7f080015;
			public const int routePickupActivityBackgroundImage = 0x7f0800ef;
			public const int routePickupDateIcon = 0x7f0800b2;
			public const int routePickupEnRouteIcon = 0x7f0800b7;
			public const int routePickupFragment = 0x7f0800f0;
			public const int routePickupGroupingRowTitle = 0x7f0800b9;
			public const int routePickupRowComments = 0x7f0800b8;
			public const int routePickupRowvalue = 0x7f0800b3;
			public const int routePickupSelectedIcon = 0x7f0800b1;
			public const int routePickupTimeIcon = 0x7f0800b4;
			public const int routePickupTimeRangeText = 0x7f0800b6;
			public const int routePickupVisitText = 0x7f0800b5;
			public const int select = 0x7f0800af;
			public const int selectStoresFragment1 = 0x7f0800be;
			public const int select_dialog_listview = 0x7f080012;
			public const int selectedImage = 0x7f0800b0;
			public const int sign_up_divider3 = 0x7f08003d;
			public const int spot_widget_id = 0x7f08005c;
			public const int storeHoursButton = 0x7f0800c5;
			public const int storeMiles = 0x7f0800c1;
			public const int storesFragment1 = 0x7f0800c9;
			public const int supplementalActionButton = 0x7f080023;
			public const int switchItem = 0x7f08006a;
			public const int text1 = 0x7f08006b;
			public const int textField = 0x7f080013;
			public const int title = 0x7f080017;
			public const int titleDivider = 0x7f080010;
			public const int tvAddress = 0x7f080059;
			public const int tvCreditCardsTitle = 0x7f080024;
			public const int tvDeliveryInstructionsCaption = 0x7f0800e4;
			public const int tvDescription = 0x7f080068;
			public const int tvLockerConfirmPromptMessage = 0x7f080058;
			public const int tvName = 0x7f08000d;
			public const int tvOrderCountValue = 0x7f080076;
			public const int tvPcsValue = 0x7f080078;
			public const int tvSpecialInstructionsCaption = 0x7f0800e1;
			public const int tvTitle = 0x7f080067;
			public const int tvTotalDueValue = 0x7f08007a;
			public const int tvWelcome = 0x7f08002d;
			public const int tv_OrderItemDetailName = 0x7f08000b;
			public const int tv_OrderItemDetailPrice = 0x7f08000c;
			public const int tv_OrderItemName = 0x7f080008;
			public const int tv_OrderItemPrice = 0x7f080009;
			public const int tv_cleaning_instructions_caption = 0x7f0800e7;
			public const int tv_ssi_caption = 0x7f080069;
			public const int txtClose = 0x7f0800db;
			public const int txtDay = 0x7f0800d9;
			public const int txtHoliDate = 0x7f0800d3;
			public const int txtHoliDay = 0x7f0800d5;
			public const int txtHoliName = 0x7f0800d4;
			public const int txtHoliday = 0x7f0800d6;
			public const int txtMessage = 0x7f0800cb;
			public const int txtNegativeButton = 0x7f0800d8;
			public const int txtNone = 0x7f080072;
			public const int txtOpen = 0x7f0800da;
			public const int txtPositiveButton = 0x7f0800d7;
			public const int txtScheduleTitle = 0x7f0800d1;
			public const int txtTitle = 0x7f0800ca;
			public const int vOrderRow_Divider1 = 0x7f0800f6;
			public const int vOrderRow_Divider2 = 0x7f0800f7;
			public const int vOrderRow_ID = 0x7f0800f4;
			public const int vOrderRow_Name = 0x7f0800f3;
			public const int vOrderRow_Price = 0x7f0800f5;
			public const int vOrder_RowSection_Section = 0x7f0800f9;
			public const int viewOrder_LockerInfo_Bank = 0x7f0800f1;
			public const int viewOrder_LockerInfo_Text = 0x7f0800f2;
			public const int viewTitle = 0x7f080020;
			public const int welcomeCaption = 0x7f080006;
			public const int widget_lockers_btn = 0x7f0800aa;
			public const int widget_login_btn = 0x7f0800a8;
			public const int widget_onmyway_btn = 0x7f0800ab;
			public const int widget_open_btn = 0x7f0800a7;
			public const int widget_pickup_btn = 0x7f0800a9;
		}

		public partial class Layout
		{
			public const int activity_locker_instruction = 0x7f030000;
			public const int activity_locker_order = 0x7f030001;
			public const int ActivityHome = 0x7f030002;
			public const int adapterOrderDetailChildItem = 0x7f030003;
			public const int adapterOrderDetailChildItemDetails = 0x7f030004;
			public const int adapterOrderDetailGroupItem = 0x7f030005;
			public const int addressPickerDialog = 0x7f030006;
			public const int addressPickerList = 0x7f030007;
			public const int CouponDetailHolder = 0x7f030008;
			public const int credit_card_activity = 0x7f030009;
			public const int credit_card_header_item = 0x7f03000a;
			public const int credit_card_row_item = 0x7f03000b;
			public const int credit_card_select_dialog = 0x7f03000c;
			public const int creditcard = 0x7f03000d;
			public const int fragment_menu = 0x7f03000e;
			public const int fragment_picked_up = 0x7f03000f;
			public const int fragment_profile = 0x7f030010;
			public const int fragment_ready_pickup = 0x7f030011;
			public const int FragmentSpecialInstruction = 0x7f030012;
			public const int FreeCleaningActivityLayout = 0x7f030013;
			public const int FreeCleaningReferralActivityLayout = 0x7f030014;
			public const int GiftCardsActivity = 0x7f030015;
			public const int GiftCardsDetailsActivity = 0x7f030016;
			public const int header_app = 0x7f030017;
			public const int li_Profile_NotificationsGroup = 0x7f030018;
			public const int li_Profile_NotificationsItem = 0x7f030019;
			public const int list_header_title = 0x7f03001a;
			public const int locker_select_unit_activity_layout = 0x7f03001b;
			public const int LockerDropActivity = 0x7f03001c;
			public const int LockerSelectBankLayout = 0x7f03001d;
			public const int none_row = 0x7f03001e;
			public const int OnMyWay = 0x7f03001f;
			public const int OnMyWayActivity = 0x7f030020;
			public const int Order_Activity = 0x7f030021;
			public const int OrderDetail = 0x7f030022;
			public const int OrderDetail_Footer = 0x7f030023;
			public const int OrderPayment_Footer = 0x7f030024;
			public const int Orders_Fragment_InProcess = 0x7f030025;
			public const int Orders_Fragment_Ready = 0x7f030026;
			public const int Orders_Fragment_Returned = 0x7f030027;
			public const int Orders_ListHeader = 0x7f030028;
			public const int pference_list_cell = 0x7f030029;
			public const int pickup_widget_0x2 = 0x7f03002a;
			public const int pickup_widget_2x1 = 0x7f03002b;
			public const int pickup_widget_2x2 = 0x7f03002c;
			public const int profile = 0x7f03002d;
			public const int profile_notification_group_fragment = 0x7f03002e;
			public const int route_pickup_card_row = 0x7f03002f;
			public const int route_pickup_list_row = 0x7f030030;
			public const int route_pickup_list_row_group = 0x7f030031;
			public const int select_store = 0x7f030032;
			public const int select_stores_activity = 0x7f030033;
			public const int share_entry = 0x7f030034;
			public const int stores_activity = 0x7f030035;
			public const int stores_hours_popup = 0x7f030036;
			public const int StoresHoursDialog_item = 0x7f030037;
			public const int TableEntryView = 0x7f030038;
			public const int UI_Profile_SpecialInstructions = 0x7f030039;
			public const int ui_tab_entry = 0x7f03003a;
			public const int view_activity_route_pickup = 0x7f03003b;
			public const int view_order_lockerinfo = 0x7f03003c;
			public const int view_order_row = 0x7f03003d;
			public const int view_order_row_addition = 0x7f03003e;
			public const int view_order_row_section = 0x7f03003f;
		}

		public partial class String
		{
			public const int application_name = 0x7f060000;
			public const int error = 0x7f060001;
			public const int pickup_widget_name = 0x7f060002;
		}

		public partial class Style
		{
			public const int MyTheme_Base = 0x7f070000;
			public const int MyThemeNoTitle = 0x7f070001;
		}

		public partial class Xml
		{
			public const int pickup_widget = 0x7f040000;
		}
	}
}
#pragma warning restore 1591
