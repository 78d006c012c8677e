// CodeSMART.cs imports these three namespaces and uses nothing from them; no part declares them.
namespace SyvoRix.CodeSMART2008_2K5.Core { }
namespace SyvoRix.CodeSMART2008_2K5.Shared { }
namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzerLib { }
