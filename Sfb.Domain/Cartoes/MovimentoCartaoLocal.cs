using System.Text.Json.Nodes;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Domain.Cartoes;

/// <summary>Movimento de cartão VIP guardado localmente.</summary>
public sealed record MovimentoCartaoLocal(
    long Id, TipoBilhete TipoBilhete, string NumeroBilhete, MovimentoCartao Movimento,
    int UserId, DateTimeOffset Data);
