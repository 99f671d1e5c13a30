using Xunit;

namespace BackEnd.Tests.Reports
{
    /// <summary>Tests, die das Arbeitsverzeichnis des Prozesses wechseln, laufen nicht gleichzeitig.</summary>
    [CollectionDefinition("Arbeitsverzeichnis", DisableParallelization = true)]
    public class ArbeitsverzeichnisSammlung
    {
    }
}
