using System.Runtime.CompilerServices;

// Directory.Build.props turns off generated assembly info, so the tests are named here.
[assembly: InternalsVisibleTo("CSharpTests")]
