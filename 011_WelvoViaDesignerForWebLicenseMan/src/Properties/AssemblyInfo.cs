using System.Reflection;
using System.Runtime.InteropServices;

[assembly: AssemblyTitle("WelvoVia License Manager")]
[assembly: AssemblyDescription("Licence manager of the Designer for the web: serial numbers and the ACT! users associated with them.")]
[assembly: AssemblyCompany("WelvoVia Results")]
[assembly: AssemblyProduct("WelvoVia License Manager")]
[assembly: AssemblyCopyright("Copyright © WelvoVia Results")]
[assembly: ComVisible(false)]
[assembly: AssemblyVersion("3.0.0.0")]
[assembly: AssemblyFileVersion("3.0.0.0")]
