using System.Reflection;
using System.Runtime.CompilerServices;

// General Information about an assembly is controlled through the following 
// set of attributes. Change these attribute values to modify the information
// associated with an assembly.
[assembly: AssemblyTitle("licencingWPF")]
[assembly: AssemblyDescription("")]
[assembly: AssemblyCompany("Northwind Engineering")]
[assembly: AssemblyProduct("licencingWPF")]
[assembly: AssemblyCopyright("Copyright © Northwind Engineering. 2019.")]
[assembly: AssemblyTrademark("")]
[assembly: InternalsVisibleTo("LicenceTypes")]

// Version information for an assembly consists of the following four values:
//
//      Major Version
//      Minor Version 
//      Build Number
//      Revision
//
[assembly: AssemblyVersion("2.1.0.269")]
[assembly: AssemblyFileVersion("2.1.0.269")]
