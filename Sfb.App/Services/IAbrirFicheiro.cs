namespace Sfb.App.Services;

/// <summary>Abre um ficheiro com o programa que o Windows lhe associa.</summary>
public interface IAbrirFicheiro
{
    /// <summary>
    /// Hands the path to the program Windows associates with it rather than opening it in the app.
    /// </summary>
    void Abrir(string caminho);
}
