// WinForms unter Mono (libgdiplus) verträgt keine Fenster auf mehreren Threads zugleich:
// die Testklassen laufen nacheinander, nicht parallel.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
