using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Threading;
using Sfb.Domain.Models;
using Wpf.Ui.Appearance;
using Wpf.Ui.Controls;

namespace Sfb.App.Services;

/// <summary>
/// Aplica o tema escolhido: o do sistema, claro ou escuro. O Wpf.Ui pinta a janela e os
/// comandos; o dicionário de tokens vai logo a seguir, e prevalece.
/// </summary>
public sealed class ThemeService : IThemeService
{
    /// <summary>A cor de destaque: o mesmo azul em claro e escuro.</summary>
    public static readonly Color AccentColor = Color.FromRgb(0x19, 0x76, 0xD2);

    private const string TokensClaro = "Theme/Tokens.Light.xaml";
    private const string TokensEscuro = "Theme/Tokens.Dark.xaml";

    /// <summary>
    /// Tracks whether SystemThemeWatcher is attached, so Watch and UnWatch each run once per change
    /// between Sistema and a fixed theme.
    /// </summary>
    private bool _aObservar;
    /// <summary>
    /// True only while AplicarTema runs. The Changed handler skips events raised by our own Apply,
    /// which would otherwise start AplicarTema again.
    /// </summary>
    private bool _aAplicar;

    public ThemeService()
    {
        // Quem muda o tema de fora também reajusta a cor de destaque e os tokens.
        ApplicationThemeManager.Changed += (theme, _) =>
        {
            if (_aAplicar) return; // a minha troca; o AplicarTema já tratou do resto

            // This is deferred at Background priority so the re-application runs after the outside
            // change has finished, not inside its Changed callback.
            Application.Current.Dispatcher.BeginInvoke(() => AplicarTema(theme), DispatcherPriority.Background);
        };
    }

    public Tema Atual { get; private set; }

    public void Aplicar(Tema tema)
    {
        // Atual keeps the option as chosen. For Sistema it stays Sistema, even though the applied
        // theme is the resolved light or dark.
        Atual = tema;

        var theme = tema switch
        {
            Tema.Escuro => ApplicationTheme.Dark,
            Tema.Claro => ApplicationTheme.Light,
            _ => ApplicationThemeManager.GetSystemTheme() == SystemTheme.Dark
                ? ApplicationTheme.Dark
                : ApplicationTheme.Light,
        };

        AplicarTema(theme);

        // Seguir o sistema observa as mudanças de tema do Windows.
        var janela = Application.Current.MainWindow;
        // With no main window the theme is still applied, but the watcher is neither attached nor
        // detached, and _aObservar keeps its old value.
        if (janela is null) return;

        if (tema == Tema.Sistema && !_aObservar)
        {
            SystemThemeWatcher.Watch(janela, WindowBackdropType.Mica, false);
            _aObservar = true;
        }
        else if (tema != Tema.Sistema && _aObservar)
        {
            SystemThemeWatcher.UnWatch(janela);
            _aObservar = false;
        }
    }

    private void AplicarTema(ApplicationTheme theme)
    {
        _aAplicar = true;
        try
        {
            // All three steps run under _aAplicar. The finally clears the flag even if one of them
            // throws, so later outside changes are still handled.
            ApplicationAccentColorManager.Apply(AccentColor, theme, false, false);
            ApplicationThemeManager.Apply(theme, WindowBackdropType.Mica, false);
            AplicarTokens(theme);
        }
        finally
        {
            _aAplicar = false;
        }
    }

    /// <summary>
    /// Troca o par claro/escuro dos tokens. O par é o que vai com o tema, nem um a mais.
    /// </summary>
    private static void AplicarTokens(ApplicationTheme theme)
    {
        var pretendido = theme == ApplicationTheme.Dark ? TokensEscuro : TokensClaro;
        var dicionarios = Application.Current.Resources.MergedDictionaries;

        // Only the first merged dictionary whose source ends in either token path is found and
        // replaced.
        var atual = dicionarios.FirstOrDefault(d =>
        {
            var fonte = d.Source?.OriginalString;
            return fonte is not null && (fonte.EndsWith(TokensClaro, System.StringComparison.Ordinal) || fonte.EndsWith(TokensEscuro, System.StringComparison.Ordinal));
        });

        // The wanted pair is already merged, so re-applying the same theme reloads nothing.
        if (atual?.Source?.OriginalString.EndsWith(pretendido, System.StringComparison.Ordinal) == true) return;

        var novo = new ResourceDictionary { Source = new System.Uri($"pack://application:,,,/Sfb;component/{pretendido}", System.UriKind.Absolute) };

        // When absent, the pair is added last, after the Wpf.Ui dictionaries, so its keys win the
        // lookup. When present, it is replaced in place to keep that position.
        if (atual is null)
            dicionarios.Add(novo);
        else
            dicionarios[dicionarios.IndexOf(atual)] = novo;
    }
}
