// Stand-in for the 2K5 support library's code engine (CyvaTor.CCodeEngineClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CCodeEngine` in 022's start, and CodeSMART 10's (CodeEngine10.cs) hands on to it.
// It keeps the code elements of each document it is asked for (namespaces, types and their members, read from the IDE's
// code model) until Refresh reads them again or Clear/ClearAll drop them; while Suspended it reads none. Which elements
// take the code visual aids (HKCU CVA\Enabled) and the name markers (Markers\Enabled and the method, type and namespace
// switches) is read at Init and again at OptionsChanged. A refresh of a document whose elements were kept raises
// ElementAdded and ElementRemoved for the elements (by full name) that came and went, ElementChanged for those whose
// own text (less their members') changed, then DocumentRefreshed; 022's CvaEngine handles them. Members that no job
// calls throw NotImplementedException.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using CyvaTor;
using EnvDTE;

namespace DraraRenStandIn
{
    [Guid("BD408682-687C-4AAB-AE52-345C81A4DCEB"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeEngine2K5 : CCodeEngine___v5, CCodeEngine
    {
        private readonly Dictionary<string, CCodeEls2K5> kept = new Dictionary<string, CCodeEls2K5>();
        private Func<string, string, bool> setting;
        private bool cva, markMethods, markTypes, markNamespaces;

        public event __CCodeEngine_ElementAddedEventHandler ElementAdded;
        public event __CCodeEngine_ElementChangedEventHandler ElementChanged;
        public event __CCodeEngine_ElementRemovedEventHandler ElementRemoved;
        public event __CCodeEngine_DocumentRefreshedEventHandler DocumentRefreshed;

        public void Init(DTE oDTE, AddIn oAddin, CyvaTor.CAppSettings oAppHKCU, CyvaTor.CAppSettings oAppHKLM, object oData)
        {
            Init((section, key) =>
            {
                object value = 1;
                return Convert.ToInt32(oAppHKCU.GetSetting(ref section, ref key, ref value)) != 0;
            });
        }

        /// <summary>Starts the engine over the HKCU switch reader given (true where a switch is on).</summary>
        internal void Init(Func<string, string, bool> settingOn)
        {
            setting = settingOn;
            OptionsChanged();
        }

        public void OptionsChanged()
        {
            cva = setting("CVA", "Enabled");
            bool markers = setting("Markers", "Enabled");
            markMethods = markers && setting("Markers", "MarkersMethodNameEnabled");
            markTypes = markers && setting("Markers", "MarkersTypeNameEnabled");
            markNamespaces = markers && setting("Markers", "MarkersNamespaceNameEnabled");
            foreach (CCodeEl2K5 element in kept.Values.SelectMany(els => els.List))
                Apply(element);
        }

        public bool Suspended { get; set; }

        public void Refresh(Document oDocument)
        {
            if (Suspended || oDocument == null)
                return;
            kept.TryGetValue(oDocument.FullName, out CCodeEls2K5 before);
            kept.Remove(oDocument.FullName);
            CCodeEls2K5 after = Read(oDocument);
            if (before != null)
            {
                foreach (CCodeEl2K5 el in after.List.Where(e => !before.List.Any(b => b.Key == e.Key)))
                    ElementAdded?.Invoke(el.Element);
                foreach (CCodeEl2K5 el in before.List.Where(b => !after.List.Any(e => e.Key == b.Key)))
                    ElementRemoved?.Invoke(before.List.FirstOrDefault(p => p.Key == el.ParentKey)?.Element, el.Element);
                foreach (CCodeEl2K5 el in after.List.Where(e => before.List.Any(b => b.Key == e.Key && OwnText(before, b) != OwnText(after, e))))
                    ElementChanged?.Invoke(el.Element, EnvDTE80.vsCMChangeKind.vsCMChangeKindUnknown);
            }
            DocumentRefreshed?.Invoke(oDocument);
        }

        public CCodeEls GetCodeElementCollection(Document docX, ref string Language)
        {
            FileCodeModel model = docX.ProjectItem?.FileCodeModel;
            Language = model?.Language ?? "";
            return model == null ? null : Read(docX);
        }

        public void Clear(Document oDocument) => kept.Remove(oDocument.FullName);

        public void ClearAll() => kept.Clear();

        public void Shutdown() => kept.Clear();

        // The document's kept elements, read from its code model where none are kept and the engine isn't suspended.
        private CCodeEls2K5 Read(Document document)
        {
            if (kept.TryGetValue(document.FullName, out CCodeEls2K5 els))
                return els;
            els = new CCodeEls2K5();
            FileCodeModel model = document.ProjectItem?.FileCodeModel;
            if (Suspended || model == null)
                return els;
            Add(els, model.CodeElements, "");
            return kept[document.FullName] = els;
        }

        private void Add(CCodeEls2K5 els, CodeElements elements, string parentKey)
        {
            foreach (CodeElement element in elements)
            {
                vsCMElement kind = element.Kind;
                if (kind == vsCMElement.vsCMElementAttribute || kind == vsCMElement.vsCMElementParameter || kind == vsCMElement.vsCMElementImportStmt)
                    continue;
                var el = new CCodeEl2K5
                {
                    Element = element,
                    Kind = kind,
                    Name = element.Name,
                    Key = element.FullName,
                    ParentKey = parentKey,
                    PointStart = element.StartPoint.CreateEditPoint(),
                    PointEnd = element.EndPoint.CreateEditPoint(),
                    MKName = element.Name,
                    MKNamePoint = element.GetStartPoint(vsCMPart.vsCMPartName).CreateEditPoint(),
                    CVAEolText = element.Name,
                    Text = element.StartPoint.CreateEditPoint().GetText(element.EndPoint)
                };
                el.CVAPointStart = el.PointStart;
                Apply(el);
                els.List.Add(el);
                if (element.IsCodeType || kind == vsCMElement.vsCMElementNamespace)
                    Add(els, kind == vsCMElement.vsCMElementNamespace ? ((CodeNamespace)element).Members : ((CodeType)element).Members, el.Key);
            }
        }

        // The element's text less its members' texts.
        private static string OwnText(CCodeEls2K5 els, CCodeEl2K5 el) => els.List.Where(c => c.ParentKey == el.Key).Aggregate(el.Text, (text, c) => text.Replace(c.Text, ""));

        // The options' part: blocks take the visual aids, and names the markers of their kind where that kind is on.
        private void Apply(CCodeEl2K5 el)
        {
            bool block = el.Kind != vsCMElement.vsCMElementVariable && el.Kind != vsCMElement.vsCMElementEvent && el.Kind != vsCMElement.vsCMElementDelegate;
            el.CVAEligible = cva && block;
            bool method = el.Kind == vsCMElement.vsCMElementFunction || el.Kind == vsCMElement.vsCMElementProperty;
            el.MKEligible = method ? markMethods : el.Kind == vsCMElement.vsCMElementNamespace ? markNamespaces : block && markTypes;
        }

        public CodeElement GetCodeElementFromLine(TextDocument tdX, int iLine) => throw new NotImplementedException();
        public void GetMemberInformation(TextDocument tdX, int iLine, ref string MemberName, ref string MemberScope, ref string MemberType, ref string MemberReturnType) => throw new NotImplementedException();
        public CodeElement GetCodeElementFromLineAndType(TextDocument tdX, int iLine, ref short depth) => throw new NotImplementedException();
        public CCodeEl GetElementObjectFromLine(TextDocument tdX, int iLine) => throw new NotImplementedException();
    }

    /// <summary>The elements of a document, in the order of its text; Item takes a position from 1 or a key.</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeEls2K5 : CCodeEls
    {
        internal readonly List<CCodeEl2K5> List = new List<CCodeEl2K5>();

        public CCodeEl Item(object varIndex) => varIndex is string key ? List.First(e => e.Key == key) : List[Convert.ToInt32(varIndex) - 1];
        public bool Exists(object varIndex) => varIndex is string key ? List.Any(e => e.Key == key) : Convert.ToInt32(varIndex) - 1 < List.Count;
        public CCodeEl GetElementByCodeElement(CodeElement ceX) => List.FirstOrDefault(e => e.Element == ceX);
        public IEnumerator GetEnumerator() => List.GetEnumerator();
        public void Add(ref CCodeEl cCoItem, object varKey) => throw new NotImplementedException();
        public void Insert(ref CCodeEl cCoItem, object varKey) => throw new NotImplementedException();
        public void Remove(object varIndex) => throw new NotImplementedException();
        public void Clear() => throw new NotImplementedException();
    }

    /// <summary>One element as the engine read it; the history (Hist*) and C++ members stay empty.</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeEl2K5 : CCodeEl
    {
        internal string Text;
        public short HistImage { get; set; }
        public vsCMAccess HistAccess { get; set; }
        public string HistUniqueSgn { get; set; }
        public string HistFullName { get; set; }
        public string HistName { get; set; }
        public string HLParentKey { get; set; }
        public string HLKey { get; set; }
        public string Scope { get; set; }
        public string ReturnType { get; set; }
        public string TypeText { get; set; }
        public string Name { get; set; }
        public string ParentKey { get; set; }
        public vsCMElement Kind { get; set; }
        public EditPoint PointEnd { get; set; }
        public EditPoint PointStart { get; set; }
        public CodeElement Element { get; set; }
        public string Key { get; set; }
        public string MKName { get; set; }
        public EditPoint MKNamePoint { get; set; }
        public bool CVADontParseChildren { get; set; }
        public bool CVAIsAbstract { get; set; }
        public EditPoint CVAPointStart { get; set; }
        public string CVAEolText { get; set; }
        public bool MKEligible { get; set; }
        public bool CVAEligible { get; set; }
        public bool IsDuplicated { get; set; }
        public string CppDeclText { get; set; }
    }
}
