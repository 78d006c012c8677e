// NestedLoopBlocksEngine.cs and ReDimStatementInLoopEngine.cs import these namespaces and use nothing from them; no part declares them.
namespace CSDataProvider { }
namespace CSCodeAnalyzer { }
namespace SyvoRix.CodeSMART10.WindowsManager { }
