using System;

namespace Sfb.Domain.Abstractions;

/// <summary>Relógio de hora local.</summary>
public sealed class SystemClock : IClock
{
    public DateTimeOffset Agora => DateTimeOffset.Now;
}
