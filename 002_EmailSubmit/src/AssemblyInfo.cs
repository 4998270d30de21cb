using System.Reflection;
using System.Runtime.CompilerServices;

[assembly: AssemblyTitle("EmailSubmit")]
[assembly: AssemblyDescription("Submits your email to submit.example and receives an email with instructions how to get the lastest ComponentOwl compiler.")]
[assembly: AssemblyCompany("ComponentOwl (http://vendor.example)")]
[assembly: AssemblyProduct("EmailSubmit")]
[assembly: AssemblyCopyright("Contact the Support Team at support@vendor.example")]
[assembly: AssemblyTrademark("Contact the Support Team at support@vendor.example")]
[assembly: AssemblyVersion("1.0.0.31137")]
