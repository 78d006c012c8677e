// Stand-in for Visual Studio's solution model (EnvDTE.Solution, Projects, Project, ProjectItems, ProjectItem,
// Properties) over the files of a folder, a solution file, a project file or one source file on disk. A folder without a
// solution file gets one named after it inside it; its loose files, a project of their language, named the same way.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using EnvDTE;

namespace VisualStudioStandIn
{
    [System.Reflection.DefaultMember("Item")]
    public sealed class Solution : ComObject
    {
        private readonly StandInIde ide;
        internal readonly List<Project> List = new List<Project>();

        internal Solution(StandInIde ide, string path) : base(typeof(EnvDTE80.Solution2), typeof(EnvDTE.Solution), typeof(EnvDTE80.Solution2), typeof(Projects))
        {
            this.ide = ide;
            FullName = path;
            string extension = Path.GetExtension(path).ToLowerInvariant();
            if (Directory.Exists(path))
            {
                string solution = Directory.GetFiles(path, "*.sln").FirstOrDefault();
                if (solution != null)
                {
                    FullName = solution;
                    Read(solution);
                }
                else
                {
                    // As Visual Studio names a new solution (and a project of loose files) after its folder.
                    string name = Path.Combine(path, Path.GetFileName(path.TrimEnd(Path.DirectorySeparatorChar)));
                    FullName = name + ".sln";
                    string[] projects = Directory.GetFiles(path, "*.csproj").Concat(Directory.GetFiles(path, "*.vbproj")).ToArray();
                    foreach (string project in projects)
                        List.Add(new Project(ide, this, project, null));
                    if (projects.Length == 0)
                    {
                        List<string> files = SourceFiles(path).ToList();
                        bool basic = files.Count(f => f.EndsWith(".vb", StringComparison.OrdinalIgnoreCase)) * 2 > files.Count;
                        List.Add(new Project(ide, this, name + (basic ? ".vbproj" : ".csproj"), files));
                    }
                }
            }
            else if (extension == ".sln")
                Read(path);
            else if (extension == ".csproj" || extension == ".vbproj")
                List.Add(new Project(ide, this, path, null));
            else
                List.Add(new Project(ide, this, Path.Combine(Path.GetDirectoryName(path), Path.GetFileNameWithoutExtension(path) + (extension == ".vb" ? ".vbproj" : ".csproj")), new[] { path }));
        }

        private void Read(string solution)
        {
            // Only the entries that name a .csproj or .vbproj file match, so other project kinds
            // and solution folders are left out, whereas Visual Studio's Solution.Projects lists
            // them too.
            foreach (Match project in Regex.Matches(File.ReadAllText(solution), @"^Project\(""[^""]*""\)\s*=\s*""[^""]*"",\s*""([^""]*\.(cs|vb)proj)""", RegexOptions.Multiline))
                List.Add(new Project(ide, this, Path.GetFullPath(Path.Combine(Path.GetDirectoryName(solution), project.Groups[1].Value.Replace('\\', Path.DirectorySeparatorChar))), null));
        }

        /// <summary>The C# and VB files under a folder, outside bin and obj.</summary>
        internal static IEnumerable<string> SourceFiles(string folder)
        {
            return Directory.GetFiles(folder, "*.*", SearchOption.AllDirectories)
                .Where(f => f.EndsWith(".cs", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".vb", StringComparison.OrdinalIgnoreCase))
                .Where(f => !f.Substring(folder.Length).Split(Path.DirectorySeparatorChar).Any(d => d == "bin" || d == "obj"))
                .OrderBy(f => f, StringComparer.Ordinal);
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public object Parent
        {
            get { return ide.Proxy; }
        }

        public string FullName { get; }

        public string FileName
        {
            get { return FullName; }
        }

        /// <summary>The solution's Name: its file's name without the extension.</summary>
        public Properties Properties
        {
            // Each read of Properties builds a new dictionary, so a value set through
            // Property.Value is gone at the next read, whereas Visual Studio's properties keep a
            // value that has been set.
            get { return new Properties(ide, this, new Dictionary<string, object> { { "Name", Path.GetFileNameWithoutExtension(FullName.TrimEnd(Path.DirectorySeparatorChar)) } }); }
        }

        public bool IsOpen
        {
            // IsOpen is fixed at true and stays true after Close, whereas Visual Studio's
            // Solution.IsOpen gives false once the solution is closed.
            get { return true; }
        }

        public bool Saved
        {
            // Saved is fixed at true, whereas Visual Studio's Solution.Saved gives false while the
            // solution has unsaved changes.
            get { return true; }
        }

        public Solution Projects
        {
            get { return this; }
        }

        public int Count
        {
            get { return List.Count; }
        }

        public Project Item(object index)
        {
            if (index is string name)
                return List.FirstOrDefault(p => p.UniqueName == name || p.Name == name || p.FullName == name) ?? throw new ArgumentException(name);
            return List[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(p => p.Proxy).ToList().GetEnumerator();
        }

        internal IEnumerable<ProjectItem> AllItems
        {
            get { return List.SelectMany(p => p.ProjectItems.All); }
        }

        /// <summary>Closes the documents and the projects, raising the solution's events.</summary>
        public void Close(bool saveFirst)
        {
            ide.Events.SolutionEvents.RaiseBeforeClosing();
            // saveFirst is passed on only to the open documents, and no solution or project file
            // is written, whereas Visual Studio's Close(true) also saves the solution.
            ide.Documents.CloseAll(saveFirst ? vsSaveChanges.vsSaveChangesYes : vsSaveChanges.vsSaveChangesNo);
            List.Clear();
            ide.Events.SolutionEvents.RaiseAfterClosing();
        }

        public ProjectItem FindProjectItem(string fileName)
        {
            return AllItems.FirstOrDefault(i => i.File != null && (i.File == fileName || Path.GetFileName(i.File) == fileName));
        }
    }

    public sealed class Project : ComObject
    {
        private readonly StandInIde ide;
        private readonly Solution solution;

        internal Project(StandInIde ide, Solution solution, string file, IEnumerable<string> files) : base(typeof(EnvDTE.Project), typeof(EnvDTE.Project))
        {
            this.ide = ide;
            this.solution = solution;
            FullName = file;
            string folder = Directory.Exists(file) ? file : Path.GetDirectoryName(file);
            if (files == null)
            {
                List<string> compiled = XDocument.Load(file).Descendants().Where(e => e.Name.LocalName == "Compile")
                    .Select(e => (string)e.Attribute("Include")).Where(f => f != null)
                    .Select(f => Path.GetFullPath(Path.Combine(folder, f.Replace('\\', Path.DirectorySeparatorChar)))).ToList();
                files = compiled.Count > 0 ? compiled : Solution.SourceFiles(folder);
            }
            ProjectItems = new ProjectItems(ide, this, this);
            foreach (string item in files)
                ProjectItems.Add(folder, item);
            Properties = new Properties(ide, this, new Dictionary<string, object> { { "FullPath", folder + Path.DirectorySeparatorChar }, { "RootNamespace", Name } });
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public Solution Collection
        {
            get { return solution; }
        }

        public string FullName { get; }

        public string FileName
        {
            get { return FullName; }
        }

        public string UniqueName
        {
            get { return Path.GetFileName(FullName); }
        }

        public string Name
        {
            get { return Path.GetFileNameWithoutExtension(FullName); }
        }

        /// <summary>The C# or VB project kind.</summary>
        public string Kind
        {
            get { return FullName.EndsWith(".vbproj", StringComparison.OrdinalIgnoreCase) ? "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}" : "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"; }
        }

        public ProjectItems ProjectItems { get; }

        public Properties Properties { get; }

        /// <summary>The project's variables (EnvDTE.Globals), kept while the IDE runs.</summary>
        public Globals Globals { get; } = new Globals();

        public bool Saved
        {
            // Saved is fixed at true, whereas Visual Studio's Project.Saved gives false while the
            // project has unsaved changes.
            get { return true; }
        }

        public object ParentProjectItem
        {
            get { return null; }
        }

        public ProjectCodeModel CodeModel
        {
            get { return new ProjectCodeModel(ide, this); }
        }

        /// <summary>The C# or VB project's own object (VSLangProj.VSProject).</summary>
        public VSProject Object
        {
            get { return new VSProject(ide, this); }
        }
    }

    /// <summary>A C# or VB project's object: its assembly references, the Reference items of its file.</summary>
    public sealed class VSProject : ComObject
    {
        private readonly StandInIde ide;

        internal VSProject(StandInIde ide, Project project) : base(typeof(VSLangProj.VSProject), typeof(VSLangProj.VSProject))
        {
            this.ide = ide;
            Project = project;
            string folder = Path.GetDirectoryName(project.FullName);
            References = new References(ide, File.Exists(project.FullName)
                ? XDocument.Load(project.FullName).Descendants().Where(e => e.Name.LocalName == "Reference" && e.Attribute("Include") != null)
                    .Select(e => new Reference(ide, (string)e.Attribute("Include"), e.Elements().Where(h => h.Name.LocalName == "HintPath")
                        .Select(h => Path.GetFullPath(Path.Combine(folder, h.Value.Replace('\\', Path.DirectorySeparatorChar)))).FirstOrDefault() ?? "")).ToList()
                : new List<Reference>());
            Imports = new Imports(ide, File.Exists(project.FullName)
                ? XDocument.Load(project.FullName).Descendants().Where(e => e.Name.LocalName == "Import" && e.Attribute("Include") != null)
                    .Select(e => (string)e.Attribute("Include")).ToList()
                : new List<string>());
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public Project Project { get; }

        public References References { get; }

        /// <summary>A Visual Basic project's own imports, the Import items of its file.</summary>
        public Imports Imports { get; }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class Imports : ComObject
    {
        private readonly StandInIde ide;
        private readonly List<string> list;

        internal Imports(StandInIde ide, List<string> list) : base(typeof(VSLangProj.Imports), typeof(VSLangProj.Imports))
        {
            this.ide = ide;
            this.list = list;
        }

        public int Count
        {
            get { return list.Count; }
        }

        public string Item(int index)
        {
            return list[index - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    public sealed class References : ComObject
    {
        private readonly StandInIde ide;
        private readonly List<Reference> list;

        internal References(StandInIde ide, List<Reference> list) : base(typeof(VSLangProj.References), typeof(VSLangProj.References))
        {
            this.ide = ide;
            this.list = list;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public int Count
        {
            get { return list.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return list.Select(r => r.Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class Reference : ComObject
    {
        private readonly StandInIde ide;

        internal Reference(StandInIde ide, string name, string path) : base(typeof(VSLangProj.Reference), typeof(VSLangProj.Reference))
        {
            this.ide = ide;
            Name = name.Split(',')[0].Trim();
            Path = path;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public string Name { get; }

        public string Path { get; }

        public VSLangProj.prjReferenceType Type
        {
            get { return VSLangProj.prjReferenceType.prjReferenceTypeAssembly; }
        }
    }

    /// <summary>Stand-in for EnvDTE.CodeModel: the project's language and the code elements of all its files.</summary>
    public sealed class ProjectCodeModel : ComObject
    {
        private readonly StandInIde ide;
        private readonly Project project;

        internal ProjectCodeModel(StandInIde ide, Project project) : base(typeof(EnvDTE.CodeModel), typeof(EnvDTE.CodeModel), typeof(EnvDTE80.CodeModel2))
        {
            this.ide = ide;
            this.project = project;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public Project Parent
        {
            get { return project; }
        }

        public string Language
        {
            get { return project.Kind == "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}" ? CodeModel.Basic : CodeModel.CSharp; }
        }

        public CodeElements CodeElements
        {
            get
            {
                List<CodeElement> all = project.ProjectItems.All.Select(i => i.FileCodeModel).Where(m => m != null).SelectMany(m => m.CodeElements.List).ToList();
                return new CodeElements(null, this, all);
            }
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class ProjectItems : ComObject
    {
        private readonly StandInIde ide;
        private readonly object parent;
        internal readonly List<ProjectItem> List = new List<ProjectItem>();

        internal ProjectItems(StandInIde ide, Project project, object parent) : base(typeof(EnvDTE.ProjectItems), typeof(EnvDTE.ProjectItems))
        {
            this.ide = ide;
            ContainingProject = project;
            this.parent = parent;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public object Parent
        {
            get { return parent; }
        }

        public Project ContainingProject { get; }

        public int Count
        {
            get { return List.Count; }
        }

        public ProjectItem Item(object index)
        {
            if (index is string name)
                return List.FirstOrDefault(i => i.Name == name) ?? throw new ArgumentException(name);
            return List[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(i => i.Proxy).ToList().GetEnumerator();
        }

        /// <summary>The items here and in every folder below.</summary>
        internal IEnumerable<ProjectItem> All
        {
            get { return List.SelectMany(i => new[] { i }.Concat(i.ProjectItems.All)); }
        }

        /// <summary>Adds a file under the folder, through the folder items of its relative path.</summary>
        internal void Add(string folder, string file)
        {
            string relative = file.StartsWith(folder + Path.DirectorySeparatorChar) ? file.Substring(folder.Length + 1) : Path.GetFileName(file);
            int separator = relative.IndexOf(Path.DirectorySeparatorChar);
            if (separator < 0)
            {
                List.Add(new ProjectItem(ide, this, file, Path.GetFileName(file)));
                return;
            }
            string name = relative.Substring(0, separator);
            ProjectItem sub = List.FirstOrDefault(i => i.File == null && i.Name == name);
            if (sub == null)
                List.Add(sub = new ProjectItem(ide, this, null, name));
            sub.ProjectItems.Add(Path.Combine(folder, name), file);
        }
    }

    public sealed class ProjectItem : ComObject
    {
        private readonly StandInIde ide;
        private Document document;

        internal ProjectItem(StandInIde ide, ProjectItems collection, string file, string name) : base(typeof(EnvDTE.ProjectItem), typeof(EnvDTE.ProjectItem))
        {
            this.ide = ide;
            Collection = collection;
            File = file;
            Name = name;
            ProjectItems = new ProjectItems(ide, collection.ContainingProject, this);
            Properties = new Properties(ide, this, new Dictionary<string, object> { { "FullPath", file }, { "FileName", name }, { "SubType", SubTypeOf(collection.ContainingProject, file) } });
        }

        /// <summary>The item's SubType (Form, UserControl, Code...) from its Compile element in the project file; Code where none is given.</summary>
        private static string SubTypeOf(Project project, string file)
        {
            if (file == null || project == null || !System.IO.File.Exists(project.FullName))
                return "Code";
            string folder = Path.GetDirectoryName(project.FullName);
            XElement compile = XDocument.Load(project.FullName).Descendants().FirstOrDefault(e => e.Name.LocalName == "Compile" && e.Attribute("Include") != null
                && Path.GetFullPath(Path.Combine(folder, ((string)e.Attribute("Include")).Replace('\\', Path.DirectorySeparatorChar))) == file);
            return (string)compile?.Elements().FirstOrDefault(e => e.Name.LocalName == "SubType") ?? "Code";
        }

        /// <summary>The item's file; null for a folder.</summary>
        internal string File { get; }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public string Name { get; }

        public ProjectItems Collection { get; }

        public ProjectItems ProjectItems { get; }

        public Project ContainingProject
        {
            get { return Collection.ContainingProject; }
        }

        public Properties Properties { get; }

        /// <summary>A physical file or a physical folder.</summary>
        public string Kind
        {
            get { return File != null ? "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" : "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}"; }
        }

        public short FileCount
        {
            // FileCount is fixed at 1, for a folder item as much as for a file item.
            get { return 1; }
        }

        public string FileNames(short index)
        {
            // The index is ignored, and a folder item gives null, whereas Visual Studio gives a
            // folder item's path.
            return File;
        }

        public bool Saved
        {
            get { return document == null || document.Saved; }
        }

        /// <summary>The item's text, kept as the IDE's document whether it is open or not.</summary>
        internal Document TextDocument
        {
            get { return document ?? (document = File == null ? null : new Document(ide, File, this)); }
        }

        public Document Document
        {
            get { return ide.Documents.List.Contains(document) ? document : null; }
        }

        public bool IsOpen(string viewKind)
        {
            // viewKind is ignored, so a document open in any view counts, whereas Visual Studio
            // checks the view that is named.
            return Document != null;
        }

        public Window Open(string viewKind)
        {
            Document opened = ide.Open(TextDocument, false);
            return viewKind == EnvDTE.Constants.vsViewKindDesigner ? ide.OpenDesigner(opened) : opened.Window;
        }

        public void Save(string fileName)
        {
            document?.Save(fileName);
        }

        public Project SubProject
        {
            get { return null; }
        }

        public FileCodeModel FileCodeModel
        {
            get { return TextDocument?.CodeModel?.FileCodeModel; }
        }
    }

    /// <summary>Stand-in for EnvDTE.Properties: named values, read and set through Item(name).Value.</summary>
    [System.Reflection.DefaultMember("Item")]
    /// <summary>Named variables of a project (EnvDTE.Globals).</summary>
    public sealed class Globals : ComObject
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>();
        internal readonly HashSet<string> Persisted = new HashSet<string>();

        internal Globals() : base(typeof(EnvDTE.Globals), typeof(EnvDTE.Globals))
        {
        }

        public bool VariableExists(string name)
        {
            return Values.ContainsKey(name);
        }

        public object VariableValue(string name)
        {
            return Values[name];
        }

        public void set_VariableValue(string name, object value)
        {
            Values[name] = value;
        }

        public void set_VariablePersists(string name, bool value)
        {
            // The setting is only recorded in Persisted, and nothing is written to the project
            // file, whereas Visual Studio saves a persisted variable with the project.
            if (value) Persisted.Add(name); else Persisted.Remove(name);
        }
    }

    public sealed class Properties : ComObject
    {
        private readonly StandInIde ide;
        private readonly object parent;
        internal readonly Dictionary<string, object> Values;

        internal Properties(StandInIde ide, object parent, Dictionary<string, object> values) : base(typeof(EnvDTE.Properties), typeof(EnvDTE.Properties))
        {
            this.ide = ide;
            this.parent = parent;
            Values = values;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public object Parent
        {
            get { return parent; }
        }

        public int Count
        {
            get { return Values.Count; }
        }

        public Property Item(object index)
        {
            string name = index as string ?? Values.Keys.ElementAt(Convert.ToInt32(index) - 1);
            if (!Values.ContainsKey(name))
                throw new ArgumentException(name);
            return new Property(this, name);
        }

        public IEnumerator GetEnumerator()
        {
            return Values.Keys.Select(k => new Property(this, k).Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class Property : ComObject
    {
        private readonly Properties properties;

        internal Property(Properties properties, string name) : base(typeof(EnvDTE.Property), typeof(EnvDTE.Property))
        {
            this.properties = properties;
            Name = name;
        }

        public string Name { get; }

        public object Value
        {
            get { return properties.Values[Name]; }
            // A set only changes the dictionary: nothing reaches the project file and no property
            // is read-only, whereas Visual Studio applies the value to the project and rejects a
            // set of a read-only property.
            set { properties.Values[Name] = value; }
        }

        public Properties Parent
        {
            get { return properties; }
        }

        public Properties Collection
        {
            get { return properties; }
        }
    }
}
