using System;
using System.Runtime.InteropServices;

namespace Sfb.Domain;

public static class datetime_utils
{
    /// <summary>
    /// Converte a partir de uma data UTC para a mesma data no fuso horário de Angola (Africa/Luanda, UTC+1)
    /// </summary>
    /// <param name="utcDate">Data em UTC</param>
    /// <returns>Data convertida para o horário de Angola</returns>
    /// <exception cref="TimeZoneNotFoundException"></exception>
    /// <exception cref="InvalidTimeZoneException"></exception>
    public static DateTime ConvertToAngolaTime(this DateTime utcDate)
    {
        // Windows knows this zone only by its Windows ID, other platforms by the IANA ID, so the
        // wrong ID throws TimeZoneNotFoundException.
        string timeZoneId = RuntimeInformation.IsOSPlatform(OSPlatform.Windows)
            ? @"W. Central Africa Standard Time"
            : "Africa/Luanda";
        
        TimeZoneInfo query_tz = TimeZoneInfo.FindSystemTimeZoneById(timeZoneId);
        // A Local Kind throws ArgumentException, and Unspecified is treated as UTC.
        var local_now = TimeZoneInfo.ConvertTimeFromUtc(utcDate, query_tz);
        return local_now;
    }
}
