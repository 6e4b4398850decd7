/*
 * Sends a byte buffer unchanged to a Windows printer through the spooler and reports whether a
 * printer is ready to print. Imprimir opens the printer, starts a document and a page, writes the
 * whole buffer and then closes page, document and handle in reverse order, with nested finally
 * blocks so each opened step is closed even when a later one throws. Estado queries the printer's
 * level-2 information and maps its status and attribute flags to a single message, checking
 * conditions in a fixed order of precedence.
 */
using System.ComponentModel;
using System.Runtime.InteropServices;
using Sfb.Domain.Abstractions;

namespace Sfb.Infrastructure.Printing;

// Envio de documentos RAW para a fila de impressão do Windows.
internal static class SpoolerRawPrinter
{
    [DllImport("winspool.drv", SetLastError = true, CharSet = CharSet.Unicode)]
    private static extern bool OpenPrinter(string printerName, out nint handle, nint defaults);

    [DllImport("winspool.drv", SetLastError = true)]
    private static extern bool ClosePrinter(nint handle);

    [DllImport("winspool.drv", SetLastError = true, CharSet = CharSet.Unicode)]
    private static extern int StartDocPrinter(nint handle, int level, [In] DocInfo1 docInfo);

    [DllImport("winspool.drv", SetLastError = true)]
    private static extern bool EndDocPrinter(nint handle);

    [DllImport("winspool.drv", SetLastError = true)]
    private static extern bool StartPagePrinter(nint handle);

    [DllImport("winspool.drv", SetLastError = true)]
    private static extern bool EndPagePrinter(nint handle);

    [DllImport("winspool.drv", SetLastError = true)]
    private static extern bool WritePrinter(nint handle, byte[] buffer, int count, out int written);

    [DllImport("winspool.drv", SetLastError = true, CharSet = CharSet.Unicode)]
    private static extern bool GetPrinter(nint handle, int level, nint buffer, int size, out int needed);

    /// <summary>
    /// Matches the DOC_INFO_1 layout; it is a class so it is passed by reference, and [In] marshals
    /// it one way only.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    private sealed class DocInfo1
    {
        [MarshalAs(UnmanagedType.LPWStr)] public string? DocName;
        [MarshalAs(UnmanagedType.LPWStr)] public string? OutputFile;
        [MarshalAs(UnmanagedType.LPWStr)] public string? Datatype;
    }

    public static void Imprimir(string impressora, byte[] dados, string documento)
    {
        if (!OpenPrinter(impressora, out var handle, nint.Zero))
        {
            // The last Win32 error is read right after the failed call, before any other native
            // call can replace it.
            throw new IOException("Impressora não encontrada: " + impressora,
                new Win32Exception(Marshal.GetLastWin32Error()));
        }

        try
        {
            // The RAW datatype makes the spooler pass the bytes to the printer without driver
            // rendering; leaving OutputFile null sends them to the printer's port.
            var doc = new DocInfo1 { DocName = documento, Datatype = "RAW" };
            if (StartDocPrinter(handle, 1, doc) == 0)
            {
                throw Erro("Não foi possível iniciar a impressão");
            }

            try
            {
                if (!StartPagePrinter(handle))
                {
                    throw Erro("Não foi possível iniciar a impressão");
                }

                // A partial write counts as a failure too, so the caller never sees success unless
                // every byte was accepted.
                if (!WritePrinter(handle, dados, dados.Length, out var escritos) || escritos != dados.Length)
                {
                    throw Erro("A impressora não recebeu o documento completo");
                }

                EndPagePrinter(handle);
            }
            finally
            {
                // Runs only once StartDocPrinter has succeeded, so the job is ended even when the
                // page or write step fails.
                EndDocPrinter(handle);
            }
        }
        finally
        {
            ClosePrinter(handle);
        }
    }

    public static EstadoImpressora Estado(string impressora)
    {
        if (!OpenPrinter(impressora, out var handle, nint.Zero))
        {
            return new EstadoImpressora(false, "Impressora não encontrada: " + impressora);
        }

        try
        {
            // The first call with no buffer only asks how many bytes level-2 information needs; a
            // size of zero or less is reported as a ready printer rather than an error.
            GetPrinter(handle, 2, nint.Zero, 0, out var tamanho);
            if (tamanho <= 0)
            {
                return EstadoImpressora.Ok;
            }

            var pointer = Marshal.AllocHGlobal(tamanho);
            try
            {
                if (!GetPrinter(handle, 2, pointer, tamanho, out _))
                {
                    return EstadoImpressora.Ok;
                }

                // The string fields point into the same allocated buffer, so the structure must be
                // read before the buffer is freed.
                var info = Marshal.PtrToStructure<PrinterInfo2>(pointer);
                return Estado(info.Status, info.Attributes);
            }
            finally
            {
                Marshal.FreeHGlobal(pointer);
            }
        }
        finally
        {
            ClosePrinter(handle);
        }
    }

    private const uint StatusPaused = 0x00000001;
    private const uint StatusError = 0x00000002;
    private const uint StatusPaperJam = 0x00000008;
    private const uint StatusPaperOut = 0x00000010;
    private const uint StatusOffline = 0x00000080;
    private const uint StatusNotAvailable = 0x00001000;
    private const uint StatusUserIntervention = 0x00100000;
    private const uint StatusDoorOpen = 0x00400000;
    private const uint AttributeWorkOffline = 0x00000400;

    /// <summary>
    /// Checks run in precedence order and the first match wins: offline (from the attribute or the
    /// status) beats paper-out, which beats jam, open door, pause and general error. For example
    /// status 0x11 has both paused and paper-out bits and returns the paper-out message.
    /// </summary>
    internal static EstadoImpressora Estado(uint status, uint atributos)
    {
        if ((atributos & AttributeWorkOffline) != 0 || (status & (StatusOffline | StatusNotAvailable)) != 0)
        {
            return new EstadoImpressora(false, "Impressora desligada ou sem ligação");
        }

        if ((status & StatusPaperOut) != 0)
        {
            return new EstadoImpressora(false, "Impressora sem papel");
        }

        if ((status & StatusPaperJam) != 0)
        {
            return new EstadoImpressora(false, "Papel encravado na impressora");
        }

        if ((status & StatusDoorOpen) != 0)
        {
            return new EstadoImpressora(false, "Tampa da impressora aberta");
        }

        if ((status & StatusPaused) != 0)
        {
            return new EstadoImpressora(false, "Impressora em pausa no Windows");
        }

        if ((status & (StatusError | StatusUserIntervention)) != 0)
        {
            return new EstadoImpressora(false, "Impressora com erro");
        }

        return EstadoImpressora.Ok;
    }

    /// <summary>
    /// Must be called directly after the failing spooler call so that the wrapped error code
    /// belongs to it.
    /// </summary>
    private static IOException Erro(string mensagem) =>
        new(mensagem, new Win32Exception(Marshal.GetLastWin32Error()));

    /// <summary>
    /// Mirrors the PRINTER_INFO_2 layout field by field; the pointer fields are kept as nint
    /// because only Status and Attributes are read, but they are needed so those two land at the
    /// right offsets.
    /// </summary>
    private struct PrinterInfo2
    {
        public nint ServerName;
        public nint PrinterName;
        public nint ShareName;
        public nint PortName;
        public nint DriverName;
        public nint Comment;
        public nint Location;
        public nint DevMode;
        public nint SepFile;
        public nint PrintProcessor;
        public nint Datatype;
        public nint Parameters;
        public nint SecurityDescriptor;
        public uint Attributes;
        public uint Priority;
        public uint DefaultPriority;
        public uint StartTime;
        public uint UntilTime;
        public uint Status;
        public uint Jobs;
        public uint AveragePpm;
    }
}
