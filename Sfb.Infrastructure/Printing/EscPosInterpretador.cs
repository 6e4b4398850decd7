/*
 * Turns an ESC/POS byte stream back into a list of receipt elements for the on-screen preview.
 * Interpretar walks the bytes once with a single cursor. It dispatches on LF, ESC and GS and
 * treats every other byte as a character. Estado holds the current style and the line being built:
 * text gathers into segments of one style, and segments gather into a line. Each line, image, QR,
 * feed or cut is appended to Estado.Elementos in the order it is met.
 */
using System.Text;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Desfaz o que o <see cref="EscPosBuilder"/> emitiu e devolve o talão como
/// <see cref="TalaoVisual"/>. Serve a pré-visualização
/// (<see cref="Sfb.Domain.Abstractions.IPreVisualizacaoImpressao"/>).
///
/// <para>
/// Interpreta o subconjunto que o <see cref="EscPosBuilder"/> usa: reset, alinhamento,
/// negrito, sublinhado, tamanho duplo, avanço de linhas, imagens raster (GS v 0),
/// QR (GS ( k) e corte (GS V). Os outros comandos são ignorados.
/// </para>
///
/// <para>
/// Uma linha de texto fecha-se no seu line feed. Quando o texto passa as colunas do
/// papel, a linha é partida ali. As imagens, os QR, os avanços e os cortes fecham a
/// linha em curso antes de entrarem.
/// </para>
/// </summary>
public static class EscPosInterpretador
{
    private const byte Esc = 0x1B;
    private const byte Gs = 0x1D;
    private const byte Lf = 0x0A;

    public static TalaoVisual Interpretar(byte[] dados, int larguraMm)
    {
        var builder = EscPosBuilder.Para(larguraMm);
        var estado = new Estado(builder.Colunas);
        var i = 0;

        // Reads the next byte and advances; past the end it yields 0, so a command cut short at
        // the end of the data reads zeros instead of throwing.
        byte Ler() => i < dados.Length ? dados[i++] : (byte)0;

        while (i < dados.Length)
        {
            var b = dados[i++];
            switch (b)
            {
                case Lf:
                    // Each LF emits a line even without text, so "abc" followed by two LFs gives
                    // the text line and then one blank line.
                    estado.FecharLinha(vazia: true);
                    break;
                case Esc:
                    switch (Ler())
                    {
                        case (byte)'@':
                            estado.Reset();
                            break;
                        case (byte)'t':
                            // ESC t carries one parameter byte, consumed here so it is not written
                            // as text.
                            Ler();
                            break;
                        case (byte)'a':
                            // Masking with 3 accepts both the numeric and the ASCII-digit forms:
                            // 0x32 ('2') gives 2, 1 gives 1, and 3 is clamped to 2.
                            estado.Alinhamento = (Alinhamento)Math.Min(Ler() & 3, 2);
                            break;
                        case (byte)'E':
                            // Only bit 0 counts, so 0x31 ('1') turns bold on and 0x30 turns it
                            // off.
                            estado.Negrito = (Ler() & 1) == 1;
                            break;
                        case (byte)'-':
                            estado.Sublinhado = Ler() != 0;
                            break;
                        case (byte)'d':
                            // ESC d n: avança n linhas em branco de uma vez.
                            var linhas = Ler();
                            // Pending text becomes its own line, but no empty line is added when
                            // there is none, so the feed alone accounts for the blank space.
                            estado.FecharLinha(vazia: false);
                            estado.Elementos.Add(new AvancoTalao(linhas));
                            break;
                    }
                    break;
                case Gs:
                    switch (Ler())
                    {
                        case (byte)'!':
                            estado.Duplo = Ler() != 0;
                            break;
                        case (byte)'v':
                            {
                                Ler(); // 0
                                Ler(); // modo
                                // Both values are little-endian 16-bit numbers; the width is in
                                // bytes, so 2 bytes per row means 16 dots.
                                var bytesPorLinha = Ler() | (Ler() << 8);
                                var linhas = Ler() | (Ler() << 8);
                                var largura = bytesPorLinha * 8;
                                var pontos = new bool[largura * linhas];
                                // Bytes arrive row by row, so l * 8 plus the bit number is the
                                // dot's row-major index, most significant bit leftmost; with 2
                                // bytes per row, byte 3 bit 0x80 lands at index 24, row 1 column
                                // 8.
                                for (var l = 0; l < bytesPorLinha * linhas; l++)
                                {
                                    var octeto = Ler();
                                    for (var b2 = 0; b2 < 8; b2++)
                                        pontos[l * 8 + b2] = (octeto & (0x80 >> b2)) != 0;
                                }
                                estado.FecharLinha(vazia: false);
                                estado.Elementos.Add(new ImagemTalao(
                                    new ImagemRaster(largura, linhas, pontos),
                                    estado.Alinhamento));
                                break;
                            }
                        case (byte)'(':
                            {
                                Ler(); // k
                                var tamanho = Ler() | (Ler() << 8);
                                // pL pH give the block length after the length bytes; fim is
                                // clamped to the data end so the cursor never passes it.
                                var fim = Math.Min(i + tamanho, dados.Length);
                                // Only QR-class blocks are passed on, without the class byte, so
                                // the span starts at the function code.
                                if (tamanho >= 3 && dados[i] == '1') // cn = 0x31: QR
                                    estado.Qr(dados.AsSpan(i + 1, fim - i - 1));
                                // The cursor jumps past the whole block whether or not it was
                                // used, so its bytes are never read as text.
                                i = fim;
                                break;
                            }
                        case (byte)'V':
                            {
                                var modo = Ler();
                                // Modes 65 and 66 carry one extra byte, consumed here; other modes
                                // take none.
                                if (modo is 65 or 66) Ler();
                                estado.FecharLinha(vazia: false);
                                estado.Elementos.Add(new CorteTalao());
                                break;
                            }
                    }
                    break;
                default:
                    // Any byte not handled above, control bytes included, is mapped to a character
                    // and counted as text.
                    estado.Escrever(EscPosBuilder.Descodificar(b));
                    break;
            }
        }

        // Flushes text left without a final LF; vazia false keeps a trailing LF from adding
        // another empty line.
        estado.FecharLinha(vazia: false);
        return new TalaoVisual(builder.Colunas, builder.Pontos, estado.Elementos);
    }

    /// <summary>
    /// The public properties hold the style set by commands, while the underscore fields hold the
    /// style of the buffered text and the state of the current line.
    /// </summary>
    private sealed class Estado(int colunas)
    {
        private readonly List<SegmentoTalao> _segmentos = [];
        private readonly StringBuilder _texto = new();
        private bool _negritoTexto, _sublinhadoTexto, _duploTexto;
        private int _coluna;
        private Alinhamento? _alinhamentoLinha;
        /// <summary>
        /// Size and content survive Reset and earlier QR prints until a new 'C' or 'P' replaces
        /// them.
        /// </summary>
        private int _moduloQr = 3;
        private string _dadosQr = "";

        public List<ElementoTalao> Elementos { get; } = [];
        public Alinhamento Alinhamento { get; set; }
        public bool Negrito { get; set; }
        public bool Sublinhado { get; set; }
        public bool Duplo { get; set; }

        public void Reset()
        {
            Alinhamento = Alinhamento.Esquerda;
            Negrito = Sublinhado = Duplo = false;
        }

        public void Escrever(char c)
        {
            // Double characters take two columns: with 48 columns and 47 used, a double character
            // needs 49, so the line closes and the character starts the next one at column 2.
            var custo = Duplo ? 2 : 1;
            // The _coluna > 0 guard puts a character wider than the paper on the current empty
            // line instead of first emitting a blank line.
            if (_coluna > 0 && _coluna + custo > colunas) FecharLinha(vazia: true);
            // A style change splits the buffer into a new segment; right after a wrap the buffer
            // is already empty.
            if (_texto.Length > 0 && (Negrito != _negritoTexto
                                      || Sublinhado != _sublinhadoTexto
                                      || Duplo != _duploTexto))
                FecharSegmento();
            // A line keeps the alignment in force at its first character; a later ESC a only
            // affects the next line.
            _alinhamentoLinha ??= Alinhamento;
            _negritoTexto = Negrito;
            _sublinhadoTexto = Sublinhado;
            _duploTexto = Duplo;
            _texto.Append(c);
            _coluna += custo;
        }

        /// <summary>
        /// Fecha a linha em curso. Com <paramref name="vazia"/>, a linha entra no talão
        /// mesmo sem texto.
        /// </summary>
        public void FecharLinha(bool vazia)
        {
            FecharSegmento();
            // An empty line takes the current alignment; the spread copies _segmentos because that
            // list is cleared and reused.
            if (_segmentos.Count > 0 || vazia)
                Elementos.Add(new LinhaTalao(_alinhamentoLinha ?? Alinhamento,
                    [.. _segmentos]));
            _segmentos.Clear();
            _coluna = 0;
            _alinhamentoLinha = null;
        }

        public void Qr(ReadOnlySpan<byte> corpo)
        {
            if (corpo.Length == 0) return;
            switch (corpo[0])
            {
                case (byte)'C' when corpo.Length > 1:
                    _moduloQr = corpo[1];
                    break;
                case (byte)'P' when corpo.Length > 1:
                    // Skips the parameter byte after 'P' and keeps the rest as the content; ASCII
                    // decoding turns non-ASCII bytes into '?'.
                    _dadosQr = Encoding.ASCII.GetString(corpo[2..]);
                    break;
                // Emits a QR with the last stored content and size after closing pending text;
                // other function codes are ignored.
                case (byte)'Q':
                    FecharLinha(vazia: false);
                    Elementos.Add(new QrTalao(_dadosQr, _moduloQr));
                    break;
            }
        }

        private void FecharSegmento()
        {
            // An empty buffer adds no segment, so repeated style changes or closes never create
            // empty segments.
            if (_texto.Length == 0) return;
            _segmentos.Add(new SegmentoTalao(_texto.ToString(),
                _negritoTexto, _sublinhadoTexto, _duploTexto));
            _texto.Clear();
        }
    }
}
