// Platzhalter für DorraVo.clsSqlHandler (010), solange 010 nicht gebaut wird: Variablen.SqlHandler hat
// diesen Typ, und GetDisplayBonsPvsw liest davon nur help (die Datenbank-Vorsätze DB_NameEX_*).
// Sobald 010 baut: diese Datei löschen und 010_DorraVo\src\DorraVo.csproj referenzieren.
namespace DorraVo
{
    internal class clsSqlHandler
    {
        public kahelp.clsKahelp help;
    }
}
