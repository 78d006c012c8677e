/*
 * Decides whether an event's delegate type has the recommended event-handler shape and keeps the
 * result of the latest Process call for ProperDelegate to read. A delegate qualifies if it is the
 * generic System.EventHandler. Otherwise it qualifies if it takes exactly two parameters, the
 * first of type object and the second EventArgs or a type derived from it.
 */
using System;

using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  /// <summary>
  /// Supports the analysis of events (delegate signatures)
  /// </summary>
  class EventEngine : IDisposable
  {
    public EventEngine()
    {

    }
      /// <summary>
      /// Reset to false at the start of every Process call, so it reflects only the element passed
      /// most recently.
      /// </summary>
      bool m_properDelegate = false;
      /// <summary>
      /// When the option for the recommended signature is off, every delegate counts as proper,
      /// whatever Process found.
      /// </summary>
      public bool ProperDelegate { get { return (Options.Standards.EventHandlersRecommendedSignature==false || this.m_properDelegate); } }
    public void Process(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
    {
        EnvDTE80.CodeDelegate2 ced;
        bool isGeneric;
        this.m_properDelegate = false;

        EnvDTE80.CodeEvent ce = ceX as EnvDTE80.CodeEvent;
        if (ce == null)
            return;

        ced = ce.Type.CodeType as EnvDTE80.CodeDelegate2;
        if (ced == null)
            return;


        // C# delegate System.EventHandler<T>
        isGeneric = false;
        // The generic check compares the full type name as each language writes it: angle brackets
        // in the branch marked C#, '(Of ' in the branch marked VB. Any other language skips this
        // check and goes on to the parameter check.
        if (ceX.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
            isGeneric = ced.FullName.StartsWith("System.EventHandler<");
        // VB delegate System.EventHandler<T>
        else if (ceX.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
            isGeneric = ced.FullName.StartsWith("System.EventHandler(Of ");
        if (isGeneric)
        {
            this.m_properDelegate = true;
            return;
        }

        EnvDTE.CodeElements l = ced.Parameters;

        if (l == null)
            return;

        // CodeElements.Item is 1-based, so Item(1) is the first parameter and Item(2) the second.
        if (l.Count != 2)
            return;

        EnvDTE80.CodeParameter2 param = l.Item(1) as EnvDTE80.CodeParameter2;
        if (param == null)
            return;

        if (param.Type.AsFullName.Equals(typeof(object).FullName) == false)
            return;

        param = l.Item(2) as EnvDTE80.CodeParameter2;
        if (param == null)
            return;

        if (param.Type.AsFullName.Equals(typeof(System.EventArgs).FullName))
            this.m_properDelegate = true;

        // An exact EventArgs match is handled just above; this line accepts types derived from
        // EventArgs.
        if (param.Type.CodeType.get_IsDerivedFrom("System.EventArgs"))
            this.m_properDelegate = true;
    }

    public void Dispose()
    {
    }
  }
}
