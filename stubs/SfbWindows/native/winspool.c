/*
 * Stand-in for the Windows print spooler (winspool.drv) on other systems, built as
 * libwinspool.drv.so so that Sfb.Infrastructure's P/Invoke calls (Printing/SpoolerRawPrinter.cs)
 * run unchanged. A printer is a folder under $SFB_SPOOL_DIR (default /tmp/sfb-spool): the folder
 * name is the printer name. Each RAW document becomes a job file job-NNNNNN.raw there (its name in
 * job-NNNNNN.name). An optional file "status" holds the PRINTER_INFO_2 status bits (a number, e.g.
 * 0x10 for out of paper) and "attributes" the attribute bits. A missing printer fails with
 * ERROR_INVALID_PRINTER_NAME, as the spooler does.
 */
#include <dirent.h>
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define ERROR_INVALID_HANDLE 6
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_INVALID_LEVEL 124
#define ERROR_INVALID_PRINTER_NAME 1801

typedef struct
{
    char pasta[4096];
    FILE *job;
    int jobs;
} impressora;

typedef struct
{
    uint16_t *doc_name;
    uint16_t *output_file;
    uint16_t *datatype;
} doc_info_1;

typedef struct
{
    void *ponteiros[13];
    uint32_t attributes, priority, default_priority, start_time, until_time, status, jobs, average_ppm;
} printer_info_2;

/* UTF-16 (as .NET marshals CharSet.Unicode) to UTF-8. */
static void utf8(const uint16_t *de, char *para, size_t tamanho)
{
    size_t n = 0;
    for (; de && *de && n + 4 < tamanho; de++)
    {
        uint32_t c = *de;
        if (c >= 0xD800 && c < 0xDC00 && de[1] >= 0xDC00 && de[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++de - 0xDC00);
        if (c < 0x80)
            para[n++] = (char)c;
        else if (c < 0x800)
        {
            para[n++] = (char)(0xC0 | (c >> 6));
            para[n++] = (char)(0x80 | (c & 0x3F));
        }
        else if (c < 0x10000)
        {
            para[n++] = (char)(0xE0 | (c >> 12));
            para[n++] = (char)(0x80 | ((c >> 6) & 0x3F));
            para[n++] = (char)(0x80 | (c & 0x3F));
        }
        else
        {
            para[n++] = (char)(0xF0 | (c >> 18));
            para[n++] = (char)(0x80 | ((c >> 12) & 0x3F));
            para[n++] = (char)(0x80 | ((c >> 6) & 0x3F));
            para[n++] = (char)(0x80 | (c & 0x3F));
        }
    }
    para[n] = 0;
}

static const char *raiz(void)
{
    const char *r = getenv("SFB_SPOOL_DIR");
    return r && *r ? r : "/tmp/sfb-spool";
}

static int contar_jobs(const char *pasta)
{
    int n = 0;
    DIR *d = opendir(pasta);
    if (!d)
        return 0;
    for (struct dirent *e; (e = readdir(d));)
        if (strncmp(e->d_name, "job-", 4) == 0 && strstr(e->d_name, ".raw"))
            n++;
    closedir(d);
    return n;
}

static uint32_t ler_numero(const char *pasta, const char *ficheiro)
{
    char caminho[4200];
    unsigned long valor = 0;
    snprintf(caminho, sizeof caminho, "%s/%s", pasta, ficheiro);
    FILE *f = fopen(caminho, "r");
    if (f)
    {
        if (fscanf(f, "%li", (long *)&valor) != 1)
            valor = 0;
        fclose(f);
    }
    return (uint32_t)valor;
}

int OpenPrinterW(const uint16_t *nome, impressora **handle, void *defaults);
int OpenPrinter(const uint16_t *nome, impressora **handle, void *defaults)
{
    (void)defaults;
    char n[1024];
    struct stat st;
    utf8(nome, n, sizeof n);
    *handle = NULL;
    if (!*n || strchr(n, '/'))
    {
        errno = ERROR_INVALID_PRINTER_NAME;
        return 0;
    }
    impressora *p = calloc(1, sizeof *p);
    snprintf(p->pasta, sizeof p->pasta, "%s/%s", raiz(), n);
    if (stat(p->pasta, &st) != 0 || !S_ISDIR(st.st_mode))
    {
        free(p);
        errno = ERROR_INVALID_PRINTER_NAME;
        return 0;
    }
    *handle = p;
    return 1;
}
int OpenPrinterW(const uint16_t *nome, impressora **handle, void *defaults) { return OpenPrinter(nome, handle, defaults); }

int ClosePrinter(impressora *p)
{
    if (!p)
    {
        errno = ERROR_INVALID_HANDLE;
        return 0;
    }
    if (p->job)
        fclose(p->job);
    free(p);
    return 1;
}

int StartDocPrinter(impressora *p, int nivel, const doc_info_1 *doc)
{
    if (!p || p->job)
    {
        errno = ERROR_INVALID_HANDLE;
        return 0;
    }
    if (nivel != 1)
    {
        errno = ERROR_INVALID_LEVEL;
        return 0;
    }
    int id = contar_jobs(p->pasta) + 1;
    char caminho[4200], nome[1024];
    snprintf(caminho, sizeof caminho, "%s/job-%06d.name", p->pasta, id);
    utf8(doc ? doc->doc_name : NULL, nome, sizeof nome);
    FILE *f = fopen(caminho, "w");
    if (f)
    {
        fputs(nome, f);
        fclose(f);
    }
    snprintf(caminho, sizeof caminho, "%s/job-%06d.raw", p->pasta, id);
    p->job = fopen(caminho, "wb");
    if (!p->job)
        return 0;
    p->jobs = id;
    return id;
}
int StartDocPrinterW(impressora *p, int nivel, const doc_info_1 *doc) { return StartDocPrinter(p, nivel, doc); }

int StartPagePrinter(impressora *p)
{
    if (!p || !p->job)
    {
        errno = ERROR_INVALID_HANDLE;
        return 0;
    }
    return 1;
}

int EndPagePrinter(impressora *p) { return StartPagePrinter(p); }

int WritePrinter(impressora *p, const void *dados, int quantos, int *escritos)
{
    *escritos = 0;
    if (!p || !p->job)
    {
        errno = ERROR_INVALID_HANDLE;
        return 0;
    }
    *escritos = (int)fwrite(dados, 1, (size_t)quantos, p->job);
    return *escritos == quantos;
}

int EndDocPrinter(impressora *p)
{
    if (!p || !p->job)
    {
        errno = ERROR_INVALID_HANDLE;
        return 0;
    }
    int ok = fclose(p->job) == 0;
    p->job = NULL;
    return ok;
}

int GetPrinter(impressora *p, int nivel, printer_info_2 *buffer, int tamanho, int *necessario)
{
    if (!p)
    {
        errno = ERROR_INVALID_HANDLE;
        return 0;
    }
    if (nivel != 2)
    {
        errno = ERROR_INVALID_LEVEL;
        return 0;
    }
    *necessario = (int)sizeof(printer_info_2);
    if (!buffer || tamanho < (int)sizeof(printer_info_2))
    {
        errno = ERROR_INSUFFICIENT_BUFFER;
        return 0;
    }
    memset(buffer, 0, sizeof *buffer);
    buffer->status = ler_numero(p->pasta, "status");
    buffer->attributes = ler_numero(p->pasta, "attributes");
    buffer->jobs = (uint32_t)contar_jobs(p->pasta);
    return 1;
}
int GetPrinterW(impressora *p, int nivel, printer_info_2 *buffer, int tamanho, int *necessario) { return GetPrinter(p, nivel, buffer, tamanho, necessario); }
