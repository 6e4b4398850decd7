using CommunityToolkit.Mvvm.ComponentModel;

namespace Sfb.App.ViewModels;

/// <summary>
/// Base partilhada pelos ViewModels de página — estado carregando/vazio/pronto e
/// feedback de erro. As subclasses implementam
/// <see cref="CarregarAsync"/>.
/// </summary>
public abstract partial class PaginaViewModel : ObservableObject, IAoMostrar
{
    /// <summary>Estado da página (rever <see cref="ControllerState"/>).</summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(Carregando), nameof(Vazio), nameof(Pronto))]
    private ControllerState _estado;

    /// <summary>
    /// Está em operação um comando (guardar, carregar…)? Cada mudança reavalia os
    /// comandos via <see cref="AtualizarComandos"/>.
    /// </summary>
    [ObservableProperty]
    private bool _ocupado;

    /// <summary>Mensagem de erro a apresentar (vazia se não há erro).</summary>
    [ObservableProperty]
    private string _mensagemErro = "";

    /// <inheritdoc/>
    public abstract Task CarregarAsync();

    // DataTrigger do DataGrid do XAML só dispara em mudança observável.
    /// <summary>A página está a carregar dados.</summary>
    public bool Carregando => Estado == ControllerState.Loading;

    /// <summary>A página não tem dados (vazia ou com erro).</summary>
    public bool Vazio => Estado is ControllerState.Empty or ControllerState.Error;

    /// <summary>A página tem dados prontos a mostrar.</summary>
    public bool Pronto => Estado is ControllerState.Finish or ControllerState.Update;

    /// <summary>
    /// Mostra a página: recarrega os dados por defeito.
    /// </summary>
    public virtual Task AoMostrarAsync() => CarregarAsync();

    /// <summary>
    /// Reavalia a activação dos comandos da página. Sobreposto pelos ViewModels que
    /// expõem comandos próprios do <c>[RelayCommand]</c> — a geração partial dos
    /// setters é de cada classe, pelo que a reavaliação é explícita.
    /// </summary>
    protected virtual void AtualizarComandos()
    {
    }

    // Reage só a transições percepcionáveis — nunca a reposicionamento noutro estado.
    partial void OnEstadoChanged(ControllerState value) => AtualizarComandos();

    /// <summary>
    /// Being busy affects which commands can run, so each change of Ocupado re-evaluates them, just
    /// as Estado does. The generated setter only calls this hook when the value actually changes,
    /// so setting true twice in a row does not re-evaluate. Subclasses with their own
    /// [RelayCommand] commands must override AtualizarComandos for this to matter, because the base
    /// version does nothing.
    /// </summary>
    partial void OnOcupadoChanged(bool value) => AtualizarComandos();
}
