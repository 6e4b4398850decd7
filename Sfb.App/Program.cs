using Velopack;

namespace Sfb.App;

public static class Program
{
    /// <summary>
    /// WPF requires a single-threaded apartment.
    /// </summary>
    [STAThread]
    public static void Main()
    {
        // Velopack tem de ser a primeira coisa a correr no arranque: quando o processo é lançado
        // pelo atualizador, trata ele o pedido e termina.
        VelopackApp.Build().Run();

        var app = new App();
        // Loads App.xaml, because Main is custom.
        app.InitializeComponent();
        app.Run();
    }
}
