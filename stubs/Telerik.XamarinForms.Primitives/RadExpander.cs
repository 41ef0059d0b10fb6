// Stand-in for Telerik.XamarinForms.Primitives.RadExpander and ExpanderHeader (Telerik UI for Xamarin, not served here):
// a Forms ContentView whose content shows only while it is expanded; tapping the header toggles it.
using Xamarin.Forms;

namespace Telerik.XamarinForms.Primitives
{
    public enum ExpandCollapseIndicatorLocation { End }

    public class RadExpander : RadBorder
    {
        public static readonly BindableProperty IsExpandedProperty =
            BindableProperty.Create(nameof(IsExpanded), typeof(bool), typeof(RadExpander), false, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((RadExpander)b).UpdateContent());

        public static readonly BindableProperty HeaderProperty =
            BindableProperty.Create(nameof(Header), typeof(ExpanderHeader), typeof(RadExpander), null,
                propertyChanged: (b, o, n) => ((RadExpander)b).AttachHeader((ExpanderHeader)o, (ExpanderHeader)n));

        public bool IsExpanded
        {
            get => (bool)GetValue(IsExpandedProperty);
            set => SetValue(IsExpandedProperty, value);
        }

        public ExpanderHeader Header
        {
            get => (ExpanderHeader)GetValue(HeaderProperty);
            set => SetValue(HeaderProperty, value);
        }

        protected override void OnPropertyChanged(string propertyName = null)
        {
            base.OnPropertyChanged(propertyName);
            if (propertyName == ContentProperty.PropertyName)
                UpdateContent();
        }

        void AttachHeader(ExpanderHeader oldHeader, ExpanderHeader newHeader)
        {
            if (oldHeader != null)
                oldHeader.Parent = null;
            if (newHeader != null)
            {
                newHeader.Parent = this;
                newHeader.GestureRecognizers.Add(new TapGestureRecognizer { Command = new Command(() => IsExpanded = !IsExpanded) });
            }
        }

        void UpdateContent()
        {
            if (Content != null)
                Content.IsVisible = IsExpanded;
        }
    }

    public class ExpanderHeader : RadBorder
    {
        public string IndicatorText { get; set; }
        public Color IndicatorColor { get; set; }
        public double IndicatorFontSize { get; set; }
        public ExpandCollapseIndicatorLocation IndicatorLocation { get; set; }
        public int IndicatorAnimationDuration { get; set; }
        public Easing IndicatorAnimationEasing { get; set; }
    }
}
