/*
 * Builds a themed, title-less dialog that shows one or more instruction pages in a ViewPager, each
 * page being a WebView loaded either from a URL or from inline HTML. Both public CreateDialog
 * overloads funnel into Create, which wires up the pager adapter, the optional two-tab strip and
 * the OK button. Tabs and pager stay in step both ways: tapping a tab moves the pager, and swiping
 * recolours the tabs. A page can show a check box that reports its state through checkBoxAction,
 * which only the single-page overload supplies. OK dismisses the dialog and then runs the first
 * page's CompletionHandler.
 */
using System;
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Support.V4.View;
using Android.Views;
using Android.Webkit;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerInstructionDialog
    {
        private static AppFramework.AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Multi-page form. It passes no check-box callback, so a page with ShowCheckBog set still
        /// shows its check box, but clicks on it report nothing.
        /// </summary>
        public static Dialog CreateDialog(Context context, List<InstructionPageItem> pages)
        {
            return Create(context, pages);
        }

        /// <summary>
        /// Single-page form. It wraps the page in a one-item list, which keeps the tab strip
        /// hidden, and forwards checkBoxAction to the adapter.
        /// </summary>
        public static Dialog CreateDialog(Context context, InstructionPageItem page, Action<bool> checkBoxAction = null)
        {
            return Create(context, new List<InstructionPageItem> { page }, checkBoxAction);
        }

        private static Dialog Create(Context context, List<InstructionPageItem> pages, Action<bool> checkBoxAction = null)
        {
            var dialog = new Dialog(context, global::Android.Resource.Style.ThemeDialog);
            dialog.RequestWindowFeature((int)WindowFeatures.NoTitle);
            dialog.SetContentView(Resource.Layout.dialog_instructions);
            var viewPages = dialog.FindViewById<ViewPager>(Resource.Id.dialogInstructions_pages);
            var adapter = new InstructionPagerAdapter(context, pages);
            // The adapter reads this field when a check box is clicked, not when the page is
            // built.
            adapter.checkBoxAction = checkBoxAction;
            viewPages.Adapter = adapter;
            // The tab strip appears only when there is more than one page. Only two tab views are
            // wired, to pages 0 and 1, so any further page can be reached by swiping but has no
            // tab.
            dialog.FindViewById(Resource.Id.dialogInstructions_tabs).Visibility = pages.Count > 1 ? ViewStates.Visible : ViewStates.Gone;
            if (pages.Count > 1)
            {
                var tvTab1 = (TextView)dialog.FindViewById(Resource.Id.dialogInstructions_tabs_tab1);
                var tvTab2 = (TextView)dialog.FindViewById(Resource.Id.dialogInstructions_tabs_tab2);

                // Recolours both tabs for the given page index: the matching tab gets the selected
                // foreground and background, and the other gets the standard ones. For example,
                // page 1 gives tab1 standard colours and tab2 selected colours. Titles are
                // reapplied from pages[0] and pages[1] on every call.
                Action<int> updateTabs = page =>
                {
                    ResourceHelpers.SetFrameworkLabelAttributes(tvTab1, pages[0].Title,
                        Settings.Views.General.TabAppearance.TabEntryFont,
                        page == 0 ? Settings.Views.General.TabAppearance.TabEntrySelectedForegroundColor : Settings.Views.General.TabAppearance.TabEntryStandardForegroundColor,
                        page == 0 ? Settings.Views.General.TabAppearance.TabEntrySelectedBackgroundColor : Settings.Views.General.TabAppearance.TabEntryStandardBackgroundColor);
                    ResourceHelpers.SetFrameworkLabelAttributes(tvTab2, pages[1].Title,
                        Settings.Views.General.TabAppearance.TabEntryFont,
                        page == 1 ? Settings.Views.General.TabAppearance.TabEntrySelectedForegroundColor : Settings.Views.General.TabAppearance.TabEntryStandardForegroundColor,
                        page == 1 ? Settings.Views.General.TabAppearance.TabEntrySelectedBackgroundColor : Settings.Views.General.TabAppearance.TabEntryStandardBackgroundColor);
                };

                // Used by tab clicks: it recolours the tabs first, then moves the pager to that
                // page.
                Action<int> handler = page =>
                {
                    updateTabs(page);
                    viewPages.CurrentItem = page;
                };

                tvTab1.Click += (s, a) => { handler(0); };
                tvTab2.Click += (s, a) => { handler(1); };
                // Keeps the tabs in step when the user swipes instead of tapping a tab.
                viewPages.PageSelected += (s, a) => updateTabs(a.Position);
                // The initial highlight matches the pager's starting page, which is set to 0
                // below.
                updateTabs(0);
            }

            viewPages.CurrentItem = 0;

            var okButton = (TextView)dialog.FindViewById(Resource.Id.dialogInstructions_ok);
            ResourceHelpers.SetFrameworkButtonAttributes(okButton, Settings.Views.General.Buttons.OKButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFont,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);
            // Dismisses first, then runs only pages[0].CompletionHandler, whichever page is
            // showing. A null handler is skipped.
            okButton.Click += (s, a) => { dialog.Dismiss(); pages[0].CompletionHandler?.Invoke(); };

            return dialog;
        }

        /// <summary>
        /// Supplies one inflated page view per instruction item. The view object itself serves as
        /// the pager key, which IsViewFromObject checks by identity.
        /// </summary>
        private class InstructionPagerAdapter : PagerAdapter
        {
            private Context context;
            private List<InstructionPageItem> pages;
            /// <summary>
            /// Receives the check box's new Checked value. When it is null, clicks are ignored.
            /// </summary>
            public Action<bool> checkBoxAction;

            public InstructionPagerAdapter(Context context, List<InstructionPageItem> pages)
            {
                this.context = context;
                this.pages = pages;
            }

            public override Java.Lang.Object InstantiateItem(ViewGroup collection, int position)
            {
                var view = LayoutInflater.From(collection.Context).Inflate(Resource.Layout.view_instruction_page, null);
                var instructionWebView = view.FindViewById<WebView>(Resource.Id.view_instructionPage_web);
                var page = pages[position];

                // A wide viewport lets the page's viewport meta tag set the layout width, and an
                // initial scale of 100 shows the page at 100 percent.
                instructionWebView.Settings.UseWideViewPort = true;
                instructionWebView.SetInitialScale(100);
                if (!string.IsNullOrEmpty(page.Value) && page.Value.Length > 7 && (page.Value.Substring(0, 7) == "http://" || page.Value.Substring(0, 8) == "https://"))
                    instructionWebView.LoadUrl(page.Value);
                else
                    instructionWebView.LoadData(page.Value, "text/html; charset=utf-8", "UTF-8");

                var checkBox = view.FindViewById<CheckBox>(Resource.Id.view_instructionPage_checkBox);
                // The check box is hidden unless the page asks for it, and its label, initial
                // state and click handler are set up only in that case.
                checkBox.Visibility = page.ShowCheckBog ? ViewStates.Visible : ViewStates.Gone;
                if(page.ShowCheckBog)
                {
                    ResourceHelpers.SetFrameworkLabelAttributes(checkBox, Settings.Views.LockerDropOff.HelpDismissButtonCaption, Settings.Views.General.MainSubtitleFont,
                        Settings.Views.General.LabelAppearance.TextColor);

                    checkBox.Checked = page.SelectedCheckBox;
                    // Reports the state after the click has toggled it.
                    checkBox.Click += (s, a) => { checkBoxAction?.Invoke(checkBox.Checked); };
                }

                // The pager needs the view added to the container here, and DestroyItem later
                // removes the same object.
                collection.AddView(view);
                return view;
            }

            public override void DestroyItem(ViewGroup collection, int position, Java.Lang.Object view)
            {
                collection.RemoveView((View)view);
            }

            public override int Count
            {
                get { return pages.Count; }
            }

            public override bool IsViewFromObject(View view, Java.Lang.Object obj)
            {
                return view == obj;
            }
        }

        /// <summary>
        /// Data for one page. Title labels its tab, and Value is a URL or HTML. ShowCheckBog and
        /// SelectedCheckBox control the optional check box. CompletionHandler is run by the OK
        /// button when this item is the first page.
        /// </summary>
        public class InstructionPageItem
        {
            public string Title { get; set; }
            public string Value { get; set; }
            public bool ShowCheckBog { get; set; }
            public bool SelectedCheckBox { get; set; }
            public Action CompletionHandler { get; set; }
        }
    }
}
