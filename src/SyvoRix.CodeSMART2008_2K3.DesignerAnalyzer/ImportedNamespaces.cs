// The rule files import these namespaces and use nothing from them (RuleHotkeys named its base IRule through
// CSDesignerANet, this part's own interface); no part declares them.
namespace CSDesignerANet { }
namespace CSSupportNet { }
