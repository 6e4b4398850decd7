using System.Diagnostics;
using System.IO;
using Microsoft.Win32;

namespace Sfb.App.Services;

/// <summary>IAbrirFicheiro pelo shell do Windows (a aplicacao associada ao tipo de ficheiro).</summary>
public sealed class AbrirFicheiro : IAbrirFicheiro
{
    /// <summary>
    /// Exceptions from Process.Start, such as when no application is associated with the file, are
    /// not caught here and reach the caller.
    /// </summary>
    public void Abrir(string caminho)
    {
        // UseShellExecute abre o ficheiro com a associacao do Windows, como um duplo clique no explorador.
        Process.Start(new ProcessStartInfo(caminho) { UseShellExecute = true });
    }
}

/// <summary>Um ficheiro escolhido pelo utilizador: o caminho e o tamanho.</summary>
public sealed record FicheiroEscolhido(string Caminho, long Tamanho);

/// <summary>ISelecionarFicheiro pelo explorador do Windows (os dialogos nativos do Microsoft.Win32).</summary>
public sealed class SelecionarFicheiro : ISelecionarFicheiro
{
    public FicheiroEscolhido? Abrir(string filtro)
    {
        OpenFileDialog dialog = new OpenFileDialog
        {
            Filter = filtro,
            InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
            Multiselect = false,
            CheckFileExists = true
        };
        // ShowDialog returns null or false on cancel, and both count as no choice.
        if (dialog.ShowDialog() != true)
        {
            return null;
        }

        // The size is read after the dialog closes; CheckFileExists only ensures the file existed
        // when it was picked.
        return new FicheiroEscolhido(dialog.FileName, new FileInfo(dialog.FileName).Length);
    }

    public string? GuardarComo(string nomeSugerido, string filtro)
    {
        SaveFileDialog dialog = new SaveFileDialog
        {
            FileName = nomeSugerido,
            Filter = filtro,
            InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
            OverwritePrompt = true
        };

        // OverwritePrompt asks before replacing an existing file; cancel gives null.
        return dialog.ShowDialog() == true ? dialog.FileName : null;
    }
}
