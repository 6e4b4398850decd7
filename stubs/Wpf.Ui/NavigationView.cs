// Stand-in for WPF-UI's NavigationView: a pane of items beside a frame; a page type is turned into a
// page by the page provider and shown in the frame, then Navigated is raised.
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using Wpf.Ui.Abstractions;

namespace Wpf.Ui.Abstractions
{
    /// <summary>Gives the page to show for a page type.</summary>
    public interface INavigationViewPageProvider
    {
        object? GetPage(Type pageType);
    }
}

namespace Wpf.Ui.Controls
{
    public interface INavigationView
    {
        bool Navigate(Type pageType);
    }

    public class NavigatedEventArgs(object page) : EventArgs
    {
        public object Page { get; } = page;
    }

    [ContentProperty(nameof(MenuItems))]
    [TemplatePart(Name = "PART_Frame", Type = typeof(Frame))]
    public class NavigationView : Control, INavigationView
    {
        public static readonly DependencyProperty IsPaneOpenProperty =
            DependencyProperty.Register(nameof(IsPaneOpen), typeof(bool), typeof(NavigationView), new PropertyMetadata(true));

        public static readonly DependencyProperty PaneHeaderProperty =
            DependencyProperty.Register(nameof(PaneHeader), typeof(object), typeof(NavigationView), new PropertyMetadata(null));

        public static readonly DependencyProperty PaneFooterProperty =
            DependencyProperty.Register(nameof(PaneFooter), typeof(object), typeof(NavigationView), new PropertyMetadata(null));

        public static readonly DependencyProperty OpenPaneLengthProperty =
            DependencyProperty.Register(nameof(OpenPaneLength), typeof(double), typeof(NavigationView), new PropertyMetadata(240d));

        private INavigationViewPageProvider? _paginas;
        private Frame? _frame;
        private object? _pendente;

        static NavigationView()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(NavigationView), new FrameworkPropertyMetadata(typeof(NavigationView)));
        }

        public NavigationView()
        {
            MenuItems.CollectionChanged += (_, e) => Adotar(e.NewItems);
            FooterMenuItems.CollectionChanged += (_, e) => Adotar(e.NewItems);
        }

        public ObservableCollection<object> MenuItems { get; } = [];

        public ObservableCollection<object> FooterMenuItems { get; } = [];

        public bool IsPaneOpen
        {
            get => (bool)GetValue(IsPaneOpenProperty);
            set => SetValue(IsPaneOpenProperty, value);
        }

        public object? PaneHeader
        {
            get => GetValue(PaneHeaderProperty);
            set => SetValue(PaneHeaderProperty, value);
        }

        public object? PaneFooter
        {
            get => GetValue(PaneFooterProperty);
            set => SetValue(PaneFooterProperty, value);
        }

        public double OpenPaneLength
        {
            get => (double)GetValue(OpenPaneLengthProperty);
            set => SetValue(OpenPaneLengthProperty, value);
        }

        public event EventHandler<NavigatedEventArgs>? Navigated;

        public void SetPageProviderService(INavigationViewPageProvider paginas) => _paginas = paginas;

        /// <summary>Shows the page of that type; false when no page can be had for it.</summary>
        public bool Navigate(Type pageType)
        {
            var pagina = _paginas?.GetPage(pageType) ?? Activator.CreateInstance(pageType);
            if (pagina is null) return false;

            foreach (var item in MenuItems.Concat(FooterMenuItems).OfType<NavigationViewItem>())
                item.IsActive = item.TargetPageType == pageType;

            if (_frame is null) _pendente = pagina;
            else _frame.Navigate(pagina);

            Navigated?.Invoke(this, new NavigatedEventArgs(pagina));
            return true;
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            _frame = GetTemplateChild("PART_Frame") as Frame;
            if (_frame is null) return;
            // Pages are kept by the app; the frame holds no history of its own.
            _frame.Navigated += (_, _) =>
            {
                while (_frame.CanGoBack) _frame.RemoveBackEntry();
            };
            if (_pendente is not null)
            {
                _frame.Navigate(_pendente);
                _pendente = null;
            }
        }

        private void Adotar(System.Collections.IList? itens)
        {
            if (itens is null) return;
            foreach (var item in itens.OfType<NavigationViewItem>())
                item.Dono = this;
        }
    }

    /// <summary>An entry of the pane: a click shows its TargetPageType.</summary>
    public class NavigationViewItem : Button
    {
        public static readonly DependencyProperty IconProperty =
            DependencyProperty.Register(nameof(Icon), typeof(IconElement), typeof(NavigationViewItem), new PropertyMetadata(null));

        public static readonly DependencyProperty TargetPageTypeProperty =
            DependencyProperty.Register(nameof(TargetPageType), typeof(Type), typeof(NavigationViewItem), new PropertyMetadata(null));

        public static readonly DependencyProperty IsActiveProperty =
            DependencyProperty.Register(nameof(IsActive), typeof(bool), typeof(NavigationViewItem), new PropertyMetadata(false));

        static NavigationViewItem()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(NavigationViewItem), new FrameworkPropertyMetadata(typeof(NavigationViewItem)));
        }

        internal NavigationView? Dono { get; set; }

        public IconElement? Icon
        {
            get => (IconElement?)GetValue(IconProperty);
            set => SetValue(IconProperty, value);
        }

        public Type? TargetPageType
        {
            get => (Type?)GetValue(TargetPageTypeProperty);
            set => SetValue(TargetPageTypeProperty, value);
        }

        public bool IsActive
        {
            get => (bool)GetValue(IsActiveProperty);
            set => SetValue(IsActiveProperty, value);
        }

        protected override void OnClick()
        {
            base.OnClick();
            // An item with a command (a menu action) runs only that; one with a page shows it.
            if (Command is null && TargetPageType is not null)
                Dono?.Navigate(TargetPageType);
        }
    }
}
