// Stand-in for WPF-UI's ContentDialog: a modal card drawn over the window inside a ContentDialogHost;
// ShowAsync ends with the button chosen or the result given to Hide.
using System.Windows;
using System.Windows.Controls;
using Wpf.Ui.Controls;

namespace Wpf.Ui.Controls
{
    public enum ContentDialogResult
    {
        None,
        Primary,
    }

    public enum ControlAppearance
    {
        Primary,
        Secondary,
        Success,
        Caution,
        Danger,
    }

    [TemplatePart(Name = "PART_Primary", Type = typeof(Button))]
    [TemplatePart(Name = "PART_Close", Type = typeof(Button))]
    public class ContentDialog : ContentControl
    {
        public static readonly DependencyProperty TitleProperty =
            DependencyProperty.Register(nameof(Title), typeof(object), typeof(ContentDialog), new PropertyMetadata(null));

        public static readonly DependencyProperty PrimaryButtonTextProperty =
            DependencyProperty.Register(nameof(PrimaryButtonText), typeof(string), typeof(ContentDialog), new PropertyMetadata(""));

        public static readonly DependencyProperty CloseButtonTextProperty =
            DependencyProperty.Register(nameof(CloseButtonText), typeof(string), typeof(ContentDialog), new PropertyMetadata(""));

        public static readonly DependencyProperty PrimaryButtonAppearanceProperty =
            DependencyProperty.Register(nameof(PrimaryButtonAppearance), typeof(ControlAppearance), typeof(ContentDialog),
                new PropertyMetadata(ControlAppearance.Primary));

        private TaskCompletionSource<ContentDialogResult>? _resultado;

        static ContentDialog()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(ContentDialog), new FrameworkPropertyMetadata(typeof(ContentDialog)));
        }

        public object? Title
        {
            get => GetValue(TitleProperty);
            set => SetValue(TitleProperty, value);
        }

        public string PrimaryButtonText
        {
            get => (string)GetValue(PrimaryButtonTextProperty);
            set => SetValue(PrimaryButtonTextProperty, value);
        }

        public string CloseButtonText
        {
            get => (string)GetValue(CloseButtonTextProperty);
            set => SetValue(CloseButtonTextProperty, value);
        }

        public ControlAppearance PrimaryButtonAppearance
        {
            get => (ControlAppearance)GetValue(PrimaryButtonAppearanceProperty);
            set => SetValue(PrimaryButtonAppearanceProperty, value);
        }

        /// <summary>Closes the dialog; its ShowAsync ends with this result.</summary>
        public void Hide(ContentDialogResult result = ContentDialogResult.None) => _resultado?.TrySetResult(result);

        /// <summary>Shows the dialog in the host until a button or Hide ends it, or the token is cancelled.</summary>
        internal async Task<ContentDialogResult> ShowAsync(ContentDialogHost host, CancellationToken cancellationToken)
        {
            _resultado = new TaskCompletionSource<ContentDialogResult>();
            using var registo = cancellationToken.Register(() => _resultado.TrySetResult(ContentDialogResult.None));
            host.Mostrar(this);
            try
            {
                return await _resultado.Task;
            }
            finally
            {
                host.Retirar(this);
            }
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            if (GetTemplateChild("PART_Primary") is Button primario)
                primario.Click += (_, _) => Hide(ContentDialogResult.Primary);
            if (GetTemplateChild("PART_Close") is Button fechar)
                fechar.Click += (_, _) => Hide(ContentDialogResult.None);
        }
    }

    /// <summary>Where dialogs are drawn: over the window's content, one at a time (the last shown on top).</summary>
    public class ContentDialogHost : ContentControl
    {
        private readonly List<ContentDialog> _abertos = [];

        static ContentDialogHost()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(ContentDialogHost), new FrameworkPropertyMetadata(typeof(ContentDialogHost)));
        }

        public ContentDialogHost()
        {
            Visibility = Visibility.Collapsed;
        }

        internal void Mostrar(ContentDialog dialogo)
        {
            _abertos.Add(dialogo);
            Content = dialogo;
            Visibility = Visibility.Visible;
        }

        internal void Retirar(ContentDialog dialogo)
        {
            _abertos.Remove(dialogo);
            Content = _abertos.LastOrDefault();
            if (Content is null) Visibility = Visibility.Collapsed;
        }
    }
}

namespace Wpf.Ui
{
    public interface IContentDialogService
    {
        void SetDialogHost(ContentDialogHost host);

        Task<ContentDialogResult> ShowAsync(ContentDialog dialog, CancellationToken cancellationToken);
    }

    public class ContentDialogService : IContentDialogService
    {
        private ContentDialogHost? _host;

        public void SetDialogHost(ContentDialogHost host) => _host = host;

        public Task<ContentDialogResult> ShowAsync(ContentDialog dialog, CancellationToken cancellationToken)
        {
            if (_host is null)
                throw new InvalidOperationException("The dialog host has not been set.");
            return dialog.ShowAsync(_host, cancellationToken);
        }
    }
}
