/*
 * Binds a flat list of IListRowItem rows to a ListView, choosing a layout for each row from its
 * Type: order rows, section headers, addition rows and locker-info rows. Each Type is cast to its
 * matching class (ListRowItem, ListRowContainer or ListRowLocker), so an item's Type must agree
 * with its concrete class. Order rows are styled through ViewHolder and forward taps to
 * ClickAction. OnMyWay and DeliveryRequest rows are left for InitAdditionRow subscribers to fill,
 * and every handled row is inflated fresh rather than recycled.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Runtime;
using Android.Text;
using Android.Text.Style;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Orders.Model;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Orders.Adapter
{
	public class OrderAdapter : BaseAdapter
	{
		private readonly Context _context;
		private IList<IListRowItem> _orderByStores;
		private static AppSettings Settings => AndroidApp.Settings;

		public delegate void InitAdditionRowEventHandler(View convertView, int index);
		/// <summary>
		/// Starts with an empty handler, so raising the event in GetView needs no null check when
		/// nothing has subscribed.
		/// </summary>
		public event InitAdditionRowEventHandler InitAdditionRow = delegate (View View, int index) { };

		/// <summary>
		/// Receives the ListRowItem of a tapped order row.
		/// </summary>
		public Action<ListRowItem> ClickAction;

		public OrderAdapter(Context context, IList<IListRowItem> orderByStores)
		{
			_context = context;
			_orderByStores = orderByStores;
		}

		/// <summary>
		/// Constructor used by the Xamarin.Android runtime when it wraps an existing Java object.
		/// The context and rows stay null.
		/// </summary>
		public OrderAdapter(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer)
		{
		}
        
		/// <summary>
		/// Any Type not listed in the switch returns the incoming convertView unchanged.
		/// </summary>
		public override View GetView(int position, View convertView, ViewGroup parent)
		{
			switch (_orderByStores[position].Type)
			{
				case ListRowType.None:
					{
						var rowData = (ListRowItem)_orderByStores[position];
                        convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.view_order_row, parent, false);
						var holder = CreateViewHolder(convertView);
						convertView.Tag = holder;
						holder.OrderInvoiceNumber.Text = rowData.InvoiceNumber;
                        holder.OrderDate.Text = rowData.Date;
						holder.OrderPrice.Text = rowData.Price;

                        // The price text is kept only when CurrentStatusID is at least 0x80. Below
                        // that the price label is blank, though it stays visible unless prices are
                        // hidden.
                        holder.OrderPrice.Text = rowData.CurrentStatusID >= 0x80 ? rowData.Price : string.Empty;

                        // When prices are hidden in settings, the price label collapses and the
                        // date moves to the end edge, with the outer table padding as its right
                        // padding.
                        var priceIsVisible = !Settings.Views.Orders.PriceHidden.Value;
                        holder.OrderPrice.Visibility = priceIsVisible ? ViewStates.Visible : ViewStates.Gone;
                        holder.OrderDate.Gravity = priceIsVisible ? GravityFlags.Start : GravityFlags.End;

                        holder.OrderDate.SetPadding(0, 0, priceIsVisible ? 0 : _context.Resources.GetDimensionPixelSize(Resource.Dimension.TableEntryOuterPadding), 0);

                        // Rows alternate: odd positions pass true and even positions pass false,
                        // which selects between the even and odd gradient pairs from settings.
                        convertView.Background = ResourceHelpers.GetTableEntryBackground(position % 2 != 0, 
                            Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                            Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1, Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);

                        // Only the last row of the whole list hides both dividers.
                        var isLastRow = _orderByStores.Count - 1 == position;
						holder.Divider1.Visibility = isLastRow ? ViewStates.Gone : ViewStates.Visible;
						holder.Divider2.Visibility = isLastRow ? ViewStates.Gone : ViewStates.Visible;

						// The handler captures this row's data. Because the view was just
						// inflated, handlers do not pile up on reused views.
						convertView.Click +=  (s, a) => { ClickAction.Invoke(rowData); };
                        break;
					}

				case ListRowType.Header:
					{
						var rowData = (ListRowContainer)_orderByStores[position];
						convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.view_order_row_section, parent, false);
						var section = (TextView)convertView.FindViewById(Resource.Id.vOrder_RowSection_Section);
						ResourceHelpers.SetFrameworkLabelAttributes(section, string.Empty, Settings.Views.Orders.TableEntryStandardFont, Settings.Views.Orders.TableEntryStandardColor);
						// Font and colour are applied with empty text first, and then the section
						// name is set.
						section.SetText(rowData.Name, TextView.BufferType.Normal);
						convertView.Focusable = true;
						break;
					}
				case ListRowType.OnMyWay:
				case ListRowType.DeliveryRequest:
					convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.view_order_row_addition, parent, false);
					// Subscribers receive the new view and its position and fill the view
					// themselves.
					InitAdditionRow((View)convertView, position);
					break;
				case ListRowType.LockerInfo:
					{
						var rowData = (ListRowLocker)_orderByStores[position];
						convertView = LayoutInflater.From(_context).Inflate(Resource.Layout.view_order_lockerinfo, parent, false);
						var bank = convertView.FindViewById<TextView>(Resource.Id.viewOrder_LockerInfo_Bank);
						var text = convertView.FindViewById<TextView>(Resource.Id.viewOrder_LockerInfo_Text);

						ResourceHelpers.SetFrameworkLabelAttributes(bank, rowData.LockerBank, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

						// Builds text of the form "number label: number, PIN label: PIN", with
						// each value (not its label) bolded and coloured with the primary colour.
						// If both values are empty, the text view is hidden.
						if (!string.IsNullOrEmpty(rowData.LockerNumber) || !string.IsNullOrEmpty(rowData.LockerPIN))
						{
							var sb = new SpannableStringBuilder();
							if (!string.IsNullOrEmpty(rowData.LockerNumber))
							{
								string hint = Settings.Views.Orders.LockerNumberLabel.Value + ": ";
								string text1 = hint + rowData.LockerNumber;
								sb.Append(text1);
								// The builder is still empty here, so offsets within text1 are
								// also offsets in sb. For example, a 6-character label makes an
								// 8-character hint, and the number 12 is spanned from 8 to 10.
								sb.SetSpan(new ForegroundColorSpan(Settings.Views.General.PrimaryColor.Color()), hint.Length, text1.Length, SpanTypes.ExclusiveExclusive);
								sb.SetSpan(new StyleSpan(TypefaceStyle.Bold), hint.Length, text1.Length, SpanTypes.ExclusiveExclusive);
							}
							if (!string.IsNullOrEmpty(rowData.LockerPIN))
							{
								// The separator is added only when a locker number was written
								// first.
								if (sb.Length() > 0)
									sb.Append(", ");
								string text1 = Settings.Views.Orders.LockerPINLabel.Value + ": " + rowData.LockerPIN;
								sb.Append(text1);
								// The PIN is the last thing appended, so its span runs from
								// sb.Length() minus the PIN length to the end. For example, a
								// 4-digit PIN ending a 30-character builder spans 26 to 30.
								sb.SetSpan(new ForegroundColorSpan(Settings.Views.General.PrimaryColor.Color()), sb.Length() - rowData.LockerPIN.Length, sb.Length(), SpanTypes.ExclusiveExclusive);
								sb.SetSpan(new StyleSpan(TypefaceStyle.Bold), sb.Length() - rowData.LockerPIN.Length, sb.Length(), SpanTypes.ExclusiveExclusive);
							}
							// Applies font and colour using the plain string, then replaces the
							// text with the spanned version so the value styling is kept.
							ResourceHelpers.SetFrameworkLabelAttributes(text, sb.ToString(), Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
							text.TextFormatted = sb;
						}
						else
							text.Visibility = ViewStates.Gone;

						convertView.Focusable = true;
						break;
					}
			}

			return convertView;
		}

		protected ViewHolder CreateViewHolder(View view)
		{
			return new ViewHolder(view);
		}

		/// <summary>
		/// Holds the order-row subviews, which are found once per inflated row and stored in the
		/// view's Tag. The constructor also sets the divider colours and base fonts, leaving the
		/// text empty for GetView to fill.
		/// </summary>
		public class ViewHolder : Java.Lang.Object
		{
			private static AppSettings Settings => AndroidApp.Settings;

			public TextView OrderPrice { get; set; }
			public TextView OrderDate { get; set; }
			public TextView OrderInvoiceNumber { get; set; }
			public int ChildPosition { get; set; }
			public int GroupPosition { get; set; }

			public View Divider1 { get; set; }
			public View Divider2 { get; set; }

			public ViewHolder(View view)
			{
				OrderInvoiceNumber = view.FindViewById<TextView>(Resource.Id.vOrderRow_Name);
				OrderDate = view.FindViewById<TextView>(Resource.Id.vOrderRow_ID);
				OrderPrice = view.FindViewById<TextView>(Resource.Id.vOrderRow_Price);
				Divider1 = view.FindViewById(Resource.Id.vOrderRow_Divider1);
				Divider2 = view.FindViewById(Resource.Id.vOrderRow_Divider2);

				Divider1.SetBackgroundColor(Settings.Views.Orders.TableEntrySeparatorColor1.Color());
				Divider2.SetBackgroundColor(Settings.Views.Orders.TableEntrySeparatorColor2.Color());

                ResourceHelpers.SetFrameworkLabelAttributes(OrderInvoiceNumber, string.Empty, Settings.Views.Orders.TableEntryStandardFont, Settings.Views.Orders.TableEntryStandardColor);
                ResourceHelpers.SetFrameworkLabelAttributes(OrderDate, string.Empty, Settings.Views.Orders.TableEntryStandardFont, Settings.Views.Orders.TableEntryStandardColor);
                ResourceHelpers.SetFrameworkLabelAttributes(OrderPrice, string.Empty, Settings.Views.Orders.TableEntryHighlightedFont, Settings.Views.Orders.TableEntryHighlightedColor);
            }
		}

		public override Java.Lang.Object GetItem(int position)
		{
			return _orderByStores[position];
		}

		/// <summary>
		/// Ids are just positions, which is why HasStableIds reports false.
		/// </summary>
		public override long GetItemId(int position)
		{
			return position;
		}

		public override bool HasStableIds
		{
			get { return false; }
		}

		public override int Count
		{
			get { return _orderByStores.Count; }
		}
	}
}
