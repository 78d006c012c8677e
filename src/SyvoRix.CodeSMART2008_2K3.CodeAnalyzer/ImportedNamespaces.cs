// The engines, LocalInfo, MemberInfo, TypeInfo and Utils import these namespaces of COM libraries and parsers and use
// nothing from them; no part declares them.
namespace AxCSCODEANALYZERLib.ParameterType { }
namespace AxCSCODEANALYZERLib.ConstructType { }
namespace AxCSSUPPORTLib.ParameterType { }
namespace AxCSSUPPORTLib.ConstructType { }
namespace AxSCANNERLib { }
namespace CSDEVENVLib { }
namespace AxCsSupportNet.AxtVBParser { }
namespace AxCsSupportNet.AxtCppParser { }
namespace AxCsSupportNet.AxtJSParser { }
namespace AxCsCodeAnalyzerNet.AxtEditorEngine { }
namespace SolvaRen.CSupport { }
