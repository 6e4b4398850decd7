using System.Text;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Constrói bytes ESC/POS (Epson) para impressoras térmicas. Independente do
/// driver: os bytes são enviados em <c>RAW</c>, que é como a térmica espera os
/// comandos de controlo.
/// </summary>
/// <remarks>
/// A codificação das letras usa a página de código 860 (português). O que não
/// existe na tabela (o <c>€</c>, por exemplo) passa primeiro pela forma
/// decomposta, que mantém a letra e perde só o acento; se ainda assim não
/// couber, sai um <c>?</c>.
/// </remarks>
public sealed class EscPosBuilder
{
    private const byte Esc = 0x1B;
    private const byte Gs = 0x1D;
    private const byte Lf = 0x0A;

    /// <summary>Número da tabela PC860 no comando <c>ESC t</c>.</summary>
    private const byte TabelaPc860 = 3;

    /// <summary>
    /// Regista o provedor de páginas de código; sem ele o CP860 não está
    /// disponível no .NET.
    /// </summary>
    static EscPosBuilder()
    {
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        Cp860 = Encoding.GetEncoding(
            860,
            new EncoderReplacementFallback("?"),
            DecoderFallback.ReplacementFallback);
    }

    private static readonly Encoding Cp860;
    private readonly List<byte> _bytes = new();

    public EscPosBuilder(int colunas, int pontos)
    {
        Colunas = colunas;
        Pontos = pontos;
        // Every buffer starts with ESC @ and the PC860 table, which is the table Codificar writes
        // bytes for.
        Reset();
    }

    public int Colunas { get; }
    public int Pontos { get; }

    /// <summary>
    /// Any width other than 58 gets the 48-column, 576-point layout.
    /// </summary>
    public static EscPosBuilder Para(int larguraMm) =>
        larguraMm == 58
            ? new EscPosBuilder(colunas: 32, pontos: 384)
            : new EscPosBuilder(colunas: 48, pontos: 576);

    // ── Comandos ────────────────────────────────────────────────────────────

    public EscPosBuilder Reset() => Add(Esc, (byte)'@', Esc, (byte)'t', TabelaPc860);
    public EscPosBuilder Alinhar(Alinhamento alinhamento) => Add(Esc, (byte)'a', (byte)alinhamento);
    public EscPosBuilder Negrito(bool ligado) => Add(Esc, (byte)'E', ligado ? (byte)1 : (byte)0);
    public EscPosBuilder Sublinhado(bool ligado) => Add(Esc, (byte)'-', ligado ? (byte)1 : (byte)0);

    /// <summary>Multiplica a letra; os dois números são 1 a 8.</summary>
    public EscPosBuilder Tamanho(int largura, int altura) =>
        Add(Gs, (byte)'!', (byte)(((largura - 1) << 4) | (altura - 1)));

    /// <summary>Escreve uma linha de texto e passa à seguinte.</summary>
    public EscPosBuilder Texto(
        string texto,
        Alinhamento alinhamento = Alinhamento.Esquerda,
        bool bold = false,
        bool grande = false,
        bool sublinhado = false)
    {
        Alinhar(alinhamento).Negrito(bold).Sublinhado(sublinhado);
        // Tamanho(2, 2) sends 0x11, with width − 1 in the high nibble and height − 1 in the low
        // one.
        if (grande) Tamanho(2, 2);
        Escrever(texto);
        Add(Lf);
        if (grande) Tamanho(1, 1);
        // Texto leaves the defaults restored, so later commands start plain and left-aligned.
        return Sublinhado(false).Negrito(false).Alinhar(Alinhamento.Esquerda);
    }

    public EscPosBuilder Regua() => Texto(new string('-', Colunas));

    /// <summary>
    /// Uma linha com colunas de largura fixa, quebrando o texto em várias linhas
    /// quando não cabe. As larguras vêm em 12 avos e convertem-se em colunas reais,
    /// assim a mesma declaração serve 48 e 32 colunas sem ajuste manual.
    /// </summary>
    public EscPosBuilder Linha(params Coluna[] colunas)
    {
        // For 7 and 5 twelfths at 32 columns: 7*32/12 = 18 and 5*32/12 = 13 leave one column
        // spare, so the last column gets 32 - 18 = 14. At least one column is required; with none,
        // the index of the last width throws.
        var larguras = colunas.Select(c => c.Largura * Colunas / 12).ToArray();
        // A última absorve o que o arredondamento deixar de folga.
        larguras[^1] = Colunas - larguras[..^1].Sum();

        var partes = colunas.Select((c, i) => Partir(c.Texto, larguras[i])).ToArray();
        int linhas = partes.Max(p => p.Count);

        Alinhar(Alinhamento.Esquerda);
        for (int l = 0; l < linhas; l++)
        {
            for (int c = 0; c < colunas.Length; c++)
            {
                // A column that ran out of pieces prints blanks, which keeps the later columns in
                // place.
                string parte = l < partes[c].Count ? partes[c][l] : "";
                // For centring, the text is padded on the left to (width + length) / 2 and then
                // filled on the right. Width 10 with "abc" gives 3 spaces before and 4 after.
                string alinhado = colunas[c].Alinhamento switch
                {
                    Alinhamento.Centro => parte.PadLeft((larguras[c] + parte.Length) / 2).PadRight(larguras[c]),
                    Alinhamento.Direita => parte.PadLeft(larguras[c]),
                    _ => parte.PadRight(larguras[c]),
                };
                Negrito(colunas[c].Negrito);
                Escrever(alinhado);
            }
            // Bold is turned off before the line feed so the next line doesn't inherit the last
            // column's style.
            Negrito(false);
            Add(Lf);
        }
        return this;
    }

    /// <summary>
    /// Imprime um bitmap com <c>GS v 0</c> em modo <c>0</c>. A largura em bytes
    /// vem de <c>Largura/8</c>; por isso a largura tem de ser múltipla de 8.
    /// </summary>
    public EscPosBuilder Imagem(ImagemRaster imagem, Alinhamento alinhamento = Alinhamento.Centro)
    {
        // Integer division drops any points past the last full byte of each row.
        int bytesLargura = imagem.Largura / 8;
        Alinhar(alinhamento);
        // The width in bytes and the height are 16-bit, low byte first. 48 bytes by 300 rows gives
        // 30 00 2C 01.
        Add(Gs, (byte)'v', (byte)'0', 0x00,
            (byte)(bytesLargura & 0xFF), (byte)(bytesLargura >> 8),
            (byte)(imagem.Altura & 0xFF), (byte)(imagem.Altura >> 8));

        for (int y = 0; y < imagem.Altura; y++)
        {
            for (int bx = 0; bx < bytesLargura; bx++)
            {
                byte b = 0;
                for (int bit = 0; bit < 8; bit++)
                {
                    // The points are read row by row, and bit 0 is the leftmost point, so it goes
                    // in the most significant bit.
                    if (imagem.Pontos[y * imagem.Largura + bx * 8 + bit])
                        b |= (byte)(0x80 >> bit);
                }
                _bytes.Add(b);
            }
        }

        Add(Lf);
        return Alinhar(Alinhamento.Esquerda);
    }

    /// <summary>
    /// QR code pelo comando GS ( k do Epson. O <paramref name="tamanho"/> é o
    /// tamanho do módulo em pontos.
    /// </summary>
    public EscPosBuilder Qr(string conteudo, int tamanho = 6)
    {
        // Encoding.ASCII turns any non-ASCII character into '?'.
        var dados = Encoding.ASCII.GetBytes(conteudo);
        // The length counts the three bytes '1' 'P' '0' plus the data. Twenty characters give 23,
        // sent as 17 00.
        int lenPL = dados.Length + 3;

        Alinhar(Alinhamento.Centro);
        Add(Gs, (byte)'(', (byte)'k', 0x04, 0x00,
            (byte)'1', (byte)'A', 0x32, 0x00);               // modelo 2
        Add(Gs, (byte)'(', (byte)'k', 0x03, 0x00,
            (byte)'1', (byte)'C', (byte)tamanho);             // tamanho do módulo
        Add(Gs, (byte)'(', (byte)'k', 0x03, 0x00,
            (byte)'1', (byte)'E', (byte)'1');                 // correção de erro: M
        Add(Gs, (byte)'(', (byte)'k',
            (byte)(lenPL & 0xFF), (byte)(lenPL >> 8),
            (byte)'1', (byte)'P', (byte)'0');                 // armazenar dados
        _bytes.AddRange(dados);
        Add(Gs, (byte)'(', (byte)'k', 0x03, 0x00,
            (byte)'1', (byte)'Q', (byte)'0');                 // imprimir
        Add(Lf);
        return Alinhar(Alinhamento.Esquerda);
    }

    /// <summary>Avança a fita sem cortar.</summary>
    public EscPosBuilder Avancar(int linhas) => Add(Esc, (byte)'d', (byte)linhas);

    /// <summary>
    /// Avança a fita até à posição de corte e corta (<c>GS V B n</c>).
    /// </summary>
    public EscPosBuilder Cortar() => Add(Gs, (byte)'V', (byte)'B', (byte)3);

    public byte[] ToArray() => _bytes.ToArray();

    // ── Texto ───────────────────────────────────────────────────────────────

    internal static byte[] Codificar(string texto)
    {
        var saida = new List<byte>(texto.Length);
        foreach (char c in texto)
        {
            // Characters are encoded one at a time so each one that doesn't map can be handled on
            // its own.
            var bytes = Cp860.GetBytes([c]);
            // O CP860 foi registado com o '?' como substituto; um '?' vindo de
            // outro carácter quer dizer que esse carácter não cabe na tabela.
            if (bytes is [0x3F] && c != '?')
            {
                // Decompõe e fica com a letra base se for ASCII; o `€` nem
                // decompõe e cai mesmo no `?`.
                var decomposto = c.ToString().Normalize(NormalizationForm.FormD)[0];
                bytes = decomposto < 128 ? [(byte)decomposto] : [(byte)'?'];
            }
            saida.AddRange(bytes);
        }
        return saida.ToArray();
    }

    /// <summary>
    /// Inverso de <see cref="Codificar"/> para um único byte em CP860.
    /// </summary>
    internal static char Descodificar(byte b) => Cp860.GetChars(new[] { b })[0];

    private void Escrever(string texto) => _bytes.AddRange(Codificar(texto));

    private static List<string> Partir(string texto, int largura)
    {
        var linhas = new List<string>();
        var resto = texto.Trim();
        while (resto.Length > largura)
        {
            // The search starts at index largura, so a space just past the width still counts and
            // the piece before it fits exactly.
            int corte = resto.LastIndexOf(' ', largura);
            // The rest is trimmed, so a space can't be at index 0. This only catches a word with
            // no space, and it cuts the word at the width.
            if (corte <= 0) corte = largura;
            linhas.Add(resto[..corte].TrimEnd());
            resto = resto[corte..].TrimStart();
        }
        // Empty text still adds one empty piece, so every column has at least one line.
        linhas.Add(resto);
        return linhas;
    }

    private EscPosBuilder Add(params byte[] bytes) { _bytes.AddRange(bytes); return this; }
}
