using System.Security.Cryptography;
using System.Text;

namespace Sfb.Domain;

public static class SecurityUtils
{
    /// <summary>
    /// Gera um cartão virtual baseado na operação, data e nonce.
    /// </summary>
    public static string GenerateVirtualCard(long operacaoId, DateOnly dataEmissao, long nonce)
    {
        // 1. Extrair MM e DD da data de emissão (YYMMDD)
        // O padrão ISO YYMMDD tem o mês no índice 2, 3 e dia no 4, 5 (1-based)
        // Em 0-based, DD é [4,5] e MM é [2,3]
        string ddmm = dataEmissao.ToString("yyMMdd")[2..6]; // MM DD
        
        // 2. Formatar números para 4 dígitos
        string opStr = operacaoId.ToString().PadLeft(4, '0');
        // PadLeft never truncates, so values above 9999 lengthen the string and shift the groups.
        // For example, op 100, 2025-01-28 and nonce 42 give 010001280042.
        string nonceStr = nonce.ToString().PadLeft(4, '0');
        
        // 3. Concatenar (12 dígitos sem separador): [OpId][MM][DD][Nonce]
        string combined = $"{opStr}{ddmm}{nonceStr}";
        
        // 4. Calcular CRC32
        uint crc = CalculateCRC32(combined);

        // 5. Retornar com separadores (ex: 0100-0128-0042-A1B2C3D4)
        return $"{combined[..4]}-{combined[4..8]}-{combined[8..]}-{crc:X8}";
    }

    /// <summary>
    /// Standard reflected CRC-32 with polynomial 0xEDB88320, where the initial and final values are
    /// all ones.
    /// </summary>
    private static uint CalculateCRC32(string input)
    {
        // Implementação simples de CRC32 (IEEE)
        uint crc = 0xFFFFFFFF;
        // The input is ASCII, so each character becomes one byte.
        byte[] bytes = Encoding.ASCII.GetBytes(input);
        
        foreach (byte b in bytes)
        {
            crc ^= b;
            for (int i = 0; i < 8; i++)
            {
                if ((crc & 1) != 0)
                    crc = (crc >> 1) ^ 0xEDB88320;
                else
                    crc >>= 1;
            }
        }
        return ~crc;
    }
}
