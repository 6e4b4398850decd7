namespace Sfb.App.Services;

/// <summary>
/// Escolher ficheiros de/para disco. É um gesto deliberado do operador: o caminho escolhido
/// não se confina à pasta de dados.
/// </summary>
public interface ISelecionarFicheiro
{
    /// <summary>Caminho para onde gravar, ou null se desistirem (o filtro é o do Win32: "Ficheiros JSON|*.json").</summary>
    string? GuardarComo(string nomeSugerido, string filtro);

    /// <summary>Ficheiro escolhido, ou null se desistirem.</summary>
    FicheiroEscolhido? Abrir(string filtro);
}
