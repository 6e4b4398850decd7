// Stand-in for WPF-UI's snackbars: timed notices stacked at the bottom of the window by a
// SnackbarPresenter; each goes away after its timeout or on its close button.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using Wpf.Ui.Controls;

namespace Wpf.Ui.Controls
{
    [TemplatePart(Name = "PART_Close", Type = typeof(Button))]
    public class Snackbar : ContentControl
    {
        public static readonly DependencyProperty TitleProperty =
            DependencyProperty.Register(nameof(Title), typeof(string), typeof(Snackbar), new PropertyMetadata(""));

        public static readonly DependencyProperty AppearanceProperty =
            DependencyProperty.Register(nameof(Appearance), typeof(ControlAppearance), typeof(Snackbar),
                new PropertyMetadata(ControlAppearance.Secondary));

        public static readonly DependencyProperty IconProperty =
            DependencyProperty.Register(nameof(Icon), typeof(IconElement), typeof(Snackbar), new PropertyMetadata(null));

        static Snackbar()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(Snackbar), new FrameworkPropertyMetadata(typeof(Snackbar)));
        }

        public string Title
        {
            get => (string)GetValue(TitleProperty);
            set => SetValue(TitleProperty, value);
        }

        public ControlAppearance Appearance
        {
            get => (ControlAppearance)GetValue(AppearanceProperty);
            set => SetValue(AppearanceProperty, value);
        }

        public IconElement? Icon
        {
            get => (IconElement?)GetValue(IconProperty);
            set => SetValue(IconProperty, value);
        }

        internal event EventHandler? Fechado;

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            if (GetTemplateChild("PART_Close") is Button fechar)
                fechar.Click += (_, _) => Fechado?.Invoke(this, EventArgs.Empty);
        }
    }

    public class SnackbarPresenter : ItemsControl
    {
        static SnackbarPresenter()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(SnackbarPresenter), new FrameworkPropertyMetadata(typeof(SnackbarPresenter)));
        }

        /// <summary>Adds the notice and removes it after the timeout.</summary>
        public void Show(Snackbar snackbar, TimeSpan timeout)
        {
            Items.Add(snackbar);
            var relogio = new DispatcherTimer { Interval = timeout };
            void retirar()
            {
                relogio.Stop();
                Items.Remove(snackbar);
            }
            relogio.Tick += (_, _) => retirar();
            snackbar.Fechado += (_, _) => retirar();
            relogio.Start();
        }
    }
}

namespace Wpf.Ui
{
    public interface ISnackbarService
    {
        void SetSnackbarPresenter(SnackbarPresenter contentPresenter);

        void Show(string title, string message, ControlAppearance appearance, IconElement? icon, TimeSpan timeout);
    }

    public class SnackbarService : ISnackbarService
    {
        private SnackbarPresenter? _presenter;

        public void SetSnackbarPresenter(SnackbarPresenter contentPresenter) => _presenter = contentPresenter;

        public void Show(string title, string message, ControlAppearance appearance, IconElement? icon, TimeSpan timeout)
        {
            if (_presenter is null)
                throw new InvalidOperationException("The snackbar presenter has not been set.");
            var mostrar = () => _presenter.Show(new Snackbar
            {
                Title = title,
                Content = message,
                Appearance = appearance,
                Icon = icon,
            }, timeout);
            // Notices may be raised from a worker thread.
            if (_presenter.Dispatcher.CheckAccess()) mostrar();
            else _presenter.Dispatcher.Invoke(mostrar);
        }
    }
}
