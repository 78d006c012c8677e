// Stand-in for the language side of a C# or VB project (VSLangProj.VSProject, Project.Object) and its assembly
// references (References, Reference): the <Reference> items of the project file, found by their HintPath or in
// the framework's folder. A project made for one source file, without a project file, has none.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace VisualStudioStandIn
{
    public sealed class VSProject : ComObject
    {
        private readonly Project project;

        internal VSProject(Project project) : base(typeof(VSLangProj.VSProject), typeof(VSLangProj.VSProject))
        {
            this.project = project;
            var list = new List<Reference>();
            if (File.Exists(project.FullName))
            {
                string folder = Path.GetDirectoryName(project.FullName);
                string framework = Path.GetDirectoryName(typeof(object).Assembly.Location);
                foreach (XElement item in XDocument.Load(project.FullName).Descendants().Where(e => e.Name.LocalName == "Reference"))
                {
                    string name = ((string)item.Attribute("Include") ?? "").Split(',')[0].Trim();
                    string hint = item.Elements().FirstOrDefault(e => e.Name.LocalName == "HintPath")?.Value;
                    string file = hint != null ? Path.GetFullPath(Path.Combine(folder, hint.Replace('\\', Path.DirectorySeparatorChar))) : Path.Combine(framework, name + ".dll");
                    if (name.Length > 0)
                        list.Add(new Reference(this, name, file));
                }
            }
            References = new References(this, list);
        }

        public EnvDTE.Project Project
        {
            get { return (EnvDTE.Project)project.Proxy; }
        }

        public References References { get; }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class References : ComObject
    {
        private readonly VSProject project;
        internal readonly List<Reference> List;

        internal References(VSProject project, List<Reference> list) : base(typeof(VSLangProj.References), typeof(VSLangProj.References))
        {
            this.project = project;
            List = list;
        }

        public VSProject ContainingProject
        {
            get { return project; }
        }

        public int Count
        {
            get { return List.Count; }
        }

        /// <summary>By 1-based index or by name.</summary>
        public Reference Item(object index)
        {
            return index is string name ? List.FirstOrDefault(r => r.Name == name) : List[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(r => r.Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class Reference : ComObject
    {
        private readonly VSProject project;

        internal Reference(VSProject project, string name, string path) : base(typeof(VSLangProj.Reference), typeof(VSLangProj.Reference))
        {
            this.project = project;
            Name = name;
            Path = path;
        }

        public VSProject ContainingProject
        {
            get { return project; }
        }

        public string Name { get; }

        public string Path { get; }

        public string Identity
        {
            get { return Name; }
        }

        public VSLangProj.prjReferenceType Type
        {
            get { return VSLangProj.prjReferenceType.prjReferenceTypeAssembly; }
        }
    }
}
