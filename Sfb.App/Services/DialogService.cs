/*
 * Builds each modal prompt in code as a WPF-UI ContentDialog and shows it through the injected
 * IContentDialogService, turning the way the user closed it into a return value. The input prompts
 * share one pattern: assemble a StackPanel of labels and fields, focus the first field on Loaded,
 * wire Enter to move to the next field or close with the primary result, then await ShowAsync.
 * Only the primary result yields data, and any other result gives null or false. The fields are
 * read after the await returns, once the dialog is already closed.
 */
using System.Windows;
using System.Windows.Controls;
using Wpf.Ui;
using Wpf.Ui.Controls;
using PasswordBox = System.Windows.Controls.PasswordBox;
using TextBlock = System.Windows.Controls.TextBlock;
using TextBox = Wpf.Ui.Controls.TextBox;

namespace Sfb.App.Services;

/// <summary>IDialogService que aloja o ContentDialog do WPF-UI no host principal.</summary>
public sealed class DialogService : IDialogService
{
    /// <summary>
    /// Shared by every method; each call builds a fresh ContentDialog and hands it to this service
    /// to show.
    /// </summary>
    private readonly IContentDialogService dialogs;

    public DialogService(IContentDialogService dialogs)
    {
        this.dialogs = dialogs;
    }

    public async Task<string?> PedirPinAsync(string titulo, string mensagem)
    {
        // Caps typing at 12 characters; a longer PIN cannot be entered here at all.
        PasswordBox pin = new PasswordBox { MaxLength = 12 };
        StackPanel conteudo = new StackPanel();
        conteudo.Children.Add(new TextBlock { Text = mensagem, TextWrapping = TextWrapping.Wrap });
        conteudo.Children.Add(pin);
        // A resource reference rather than a fixed Thickness, so the gap follows whatever
        // SfbGapTop resolves to in the running theme.
        pin.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapTop");

        // O Enter a meio do PIN confirma o dialogo.
        ContentDialog dialog = new ContentDialog
        {
            Title = titulo,
            Content = conteudo,
            PrimaryButtonText = Strings.AuditoriaDesbloquear,
            CloseButtonText = Strings.Cancelar,
            PrimaryButtonAppearance = ControlAppearance.Primary
        };
        // Focus has to wait for Loaded, because before that the box is not yet in a shown visual
        // tree.
        dialog.Loaded += (_, _) => pin.Focus();
        pin.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            // Marking the key handled keeps handlers further up the tree from acting on the same
            // Enter after the dialog is told to close.
            e.Handled = true;
            // Closes as if the primary button were clicked, so ShowAsync completes with Primary
            // and the PIN is returned.
            dialog.Hide(ContentDialogResult.Primary);
        };

        ContentDialogResult resultado = await dialogs.ShowAsync(dialog, CancellationToken.None);
        // Cancel gives null while an empty confirmed PIN gives "", letting callers tell the two
        // apart.
        return resultado == ContentDialogResult.Primary ? pin.Password : null;
    }

    public async Task<(string Atual, string Nova, string Confirmar)?> PedirNovaSenhaAsync(bool obrigatoria = false)
    {
        StackPanel conteudo = new StackPanel();
        if (obrigatoria)
        {
            TextBlock aviso = new TextBlock { Text = Strings.SenhaObrigatoriaMensagem, TextWrapping = TextWrapping.Wrap };
            aviso.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapBottom");
            conteudo.Children.Add(aviso);
        }

        // In mandatory mode there is no current-password field, so the new-password field becomes
        // first and gets no spacer above it. Campo appends to conteudo, so the order of these
        // three calls is the on-screen order.
        PasswordBox? atual = obrigatoria ? null : Campo(Strings.SenhaAtual, primeiro: true);
        PasswordBox nova = Campo(Strings.SenhaNova, primeiro: obrigatoria);
        PasswordBox confirmar = Campo(Strings.SenhaConfirmar, primeiro: false);

        // Enter avanca de campo em campo; no ultimo confirma o dialogo.
        ContentDialog dialog = new ContentDialog
        {
            Title = Strings.SenhaTitulo,
            Content = conteudo,
            PrimaryButtonText = Strings.SenhaGuardar,
            CloseButtonText = Strings.Cancelar,
            PrimaryButtonAppearance = ControlAppearance.Primary
        };
        // Focuses whichever field is first: the current password, or the new one in mandatory
        // mode.
        dialog.Loaded += (_, _) => (atual ?? nova).Focus();
        if (atual is not null)
        {
            // Only hooked when the field exists; in mandatory mode Enter starts on the
            // new-password field.
            atual.KeyDown += (_, e) =>
            {
                if (e.Key != System.Windows.Input.Key.Enter)
                {
                    return;
                }

                e.Handled = true;
                nova.Focus();
            };
        }

        nova.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            e.Handled = true;
            confirmar.Focus();
        };
        confirmar.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            e.Handled = true;
            // Only the last field closes the dialog; Enter in the earlier ones just moves focus.
            dialog.Hide(ContentDialogResult.Primary);
        };

        ContentDialogResult resultado = await dialogs.ShowAsync(dialog, CancellationToken.None);
        // With obrigatoria = true, atual is null, so the tuple comes back as ("", nova, confirmar)
        // and Atual is always non-null.
        return resultado == ContentDialogResult.Primary ? (atual?.Password ?? "", nova.Password, confirmar.Password) : null;

        // O rotulo sobre cada campo; o primeiro fica junto do titulo do dialogo, os seguintes separados.
        PasswordBox Campo(string rotulo, bool primeiro)
        {
            TextBlock texto = new TextBlock { Text = rotulo };
            texto.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapBottomSmall");
            PasswordBox pb = new PasswordBox { MaxLength = 64 };
            // Every field except the first gets a spacer Border above its label, which separates
            // it from the field before.
            if (!primeiro)
            {
                Border espacador = new Border();
                espacador.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapTop");
                conteudo.Children.Add(espacador);
            }

            conteudo.Children.Add(texto);
            conteudo.Children.Add(pb);
            return pb;
        }
    }

    public async Task<bool> AvisarEnviosPendentesAsync(string titulo, string mensagem, string acao)
    {
        // A ampulheta com a cor de envios pendentes.
        Wpf.Ui.Controls.SymbolIcon aviso = new SymbolIcon(SymbolRegular.Hourglass24, 40, filled: false);
        // Colour comes from the same brush resource used for pending sends, so the icon matches
        // that state elsewhere.
        aviso.SetResourceReference(System.Windows.Controls.Control.ForegroundProperty, "SfbSyncPendingBrush");
        aviso.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapBottom");

        StackPanel conteudo = new StackPanel();
        conteudo.Children.Add(aviso);
        conteudo.Children.Add(new TextBlock { Text = mensagem, TextWrapping = TextWrapping.Wrap, TextAlignment = TextAlignment.Center });

        // O botao "Fechar" nao cancela nada, so fecha o aviso.
        ContentDialog dialog = new ContentDialog
        {
            Title = titulo,
            Content = conteudo,
            PrimaryButtonText = acao,
            CloseButtonText = Strings.Fechar,
            PrimaryButtonAppearance = ControlAppearance.Primary
        };

        // True only when the action button is used; Close or any other dismissal gives false.
        return await dialogs.ShowAsync(dialog, CancellationToken.None) == ContentDialogResult.Primary;
    }

    public async Task<string?> PedirTextoAsync(string titulo, string placeholder, int maxLength)
    {
        // maxLength goes straight to the TextBox, where WPF treats 0 as no limit.
        TextBox texto = new TextBox { PlaceholderText = placeholder, MaxLength = maxLength };

        // Enter tambem confirma, como no PIN.
        ContentDialog dialog = new ContentDialog
        {
            Title = titulo,
            Content = texto,
            PrimaryButtonText = Strings.Ok,
            CloseButtonText = Strings.Cancelar,
            PrimaryButtonAppearance = ControlAppearance.Primary
        };
        dialog.Loaded += (_, _) => texto.Focus();
        texto.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            e.Handled = true;
            dialog.Hide(ContentDialogResult.Primary);
        };

        ContentDialogResult resultado = await dialogs.ShowAsync(dialog, CancellationToken.None);
        // Unlike the card number, this text comes back untrimmed, spaces included.
        return resultado == ContentDialogResult.Primary ? texto.Text : null;
    }

    public async Task<string?> PedirSegredoAsync(string titulo, string mensagem)
    {
        // Allows up to 512 characters, far more than the PIN or password fields.
        PasswordBox segredo = new PasswordBox { MaxLength = 512 };
        StackPanel conteudo = new StackPanel();
        conteudo.Children.Add(new TextBlock { Text = mensagem, TextWrapping = TextWrapping.Wrap });
        conteudo.Children.Add(segredo);
        segredo.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapTop");

        // Enter a meio do segredo confirma o dialogo, como no PIN.
        ContentDialog dialog = new ContentDialog
        {
            Title = titulo,
            Content = conteudo,
            PrimaryButtonText = Strings.Guardar,
            CloseButtonText = Strings.Cancelar,
            PrimaryButtonAppearance = ControlAppearance.Primary
        };
        dialog.Loaded += (_, _) => segredo.Focus();
        segredo.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            e.Handled = true;
            dialog.Hide(ContentDialogResult.Primary);
        };

        ContentDialogResult resultado = await dialogs.ShowAsync(dialog, CancellationToken.None);
        return resultado == ContentDialogResult.Primary ? segredo.Password : null;
    }

    public async Task<(string Numero, string Pin)?> PedirCartaoAsync(string titulo, string confirmar, string? valor = null)
    {
        StackPanel conteudo = new StackPanel();
        if (valor is not null)
        {
            // Shown only when a value is passed; valor is already a string and is dropped into the
            // CartaoPagamentoValor format as is.
            Wpf.Ui.Controls.TextBlock total = new Wpf.Ui.Controls.TextBlock { Text = string.Format(Strings.CartaoPagamentoValor, valor), FontTypography = FontTypography.BodyStrong };
            total.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapBottom");
            conteudo.Children.Add(total);
        }

        TextBlock rotuloNumero = new TextBlock { Text = Strings.CartaoNumero };
        rotuloNumero.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapBottomSmall");
        conteudo.Children.Add(rotuloNumero);
        TextBox numero = new TextBox
        {
            PlaceholderText = Strings.CartaoNumeroAjuda,
            MaxLength = 64,
            Icon = new SymbolIcon(SymbolRegular.Wallet24, 14)
        };
        conteudo.Children.Add(numero);

        // Spacer between the number field and the PIN label, giving the same gap Campo uses in the
        // password dialog.
        Border espacador = new Border();
        espacador.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapTop");
        conteudo.Children.Add(espacador);
        TextBlock rotuloPin = new TextBlock { Text = Strings.CartaoPin };
        rotuloPin.SetResourceReference(FrameworkElement.MarginProperty, "SfbGapBottomSmall");
        conteudo.Children.Add(rotuloPin);
        // The card PIN is capped at 9 characters, separately from the 12 used by PedirPinAsync.
        PasswordBox pin = new PasswordBox { MaxLength = 9 };
        conteudo.Children.Add(pin);

        // Enter no numero avanca para o PIN; no PIN confirma o dialogo.
        ContentDialog dialog = new ContentDialog
        {
            Title = titulo,
            Content = conteudo,
            PrimaryButtonText = confirmar,
            CloseButtonText = Strings.CartaoVoltar,
            PrimaryButtonAppearance = ControlAppearance.Primary
        };
        // Focus starts on the card number, not the PIN.
        dialog.Loaded += (_, _) => numero.Focus();
        numero.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            e.Handled = true;
            pin.Focus();
        };
        pin.KeyDown += (_, e) =>
        {
            if (e.Key != System.Windows.Input.Key.Enter)
            {
                return;
            }

            e.Handled = true;
            dialog.Hide(ContentDialogResult.Primary);
        };

        ContentDialogResult resultado = await dialogs.ShowAsync(dialog, CancellationToken.None);
        // Only the number is trimmed: " 1234 " comes back as "1234", while the PIN is returned
        // exactly as typed.
        return resultado == ContentDialogResult.Primary ? (numero.Text.Trim(), pin.Password) : null;
    }

    public async Task<bool> ConfirmarAsync(string titulo, string mensagem, string confirmar, bool destrutivo = false)
    {
        ContentDialog dialog = new ContentDialog
        {
            Title = titulo,
            Content = mensagem,
            PrimaryButtonText = confirmar,
            CloseButtonText = Strings.Cancelar,
            PrimaryButtonAppearance = destrutivo ? ControlAppearance.Danger : ControlAppearance.Primary
        };

        // destrutivo only switches the button to the Danger look; the result is still true only
        // for the primary button.
        return await dialogs.ShowAsync(dialog, CancellationToken.None) == ContentDialogResult.Primary;
    }
}
