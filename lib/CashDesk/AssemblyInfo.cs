using System.Reflection;

// CashDeskLoader reads the title, company and copyright of the entry assembly when the
// application service gives none.
[assembly: AssemblyTitle("CashDesk")]
[assembly: AssemblyCompany("Torvozo")]
[assembly: AssemblyCopyright("Copyright © Torvozo")]
[assembly: AssemblyVersion("1.0.0.0")]
