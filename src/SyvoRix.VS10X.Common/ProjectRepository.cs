/*
 * Keeps one data object of type T for each Visual Studio project, keyed by project name, and
 * persists it with DataContractSerializer into a named stream of a per-project file through
 * StreamManager. Construction needs a non-empty stream name and a DTE object, or _ok stays false
 * and every load, save and lookup does nothing. Load reads the object back from storage or,
 * failing that, builds a fresh T and calls Initialize. Saving writes the object and then drops it
 * from the table, so the next Load for that project reads it back from disk. _GetDataStoreFileName
 * picks the file, preferring a GUID-named file under application data and moving an older file
 * from beside the project.
 */
using System;
using EnvDTE;
using EnvDTE80;
using System.Runtime.Serialization;
using System.Collections.Generic;
using System.IO;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell.Interop;

namespace SyvoRix.VS10X.Common
{
    /// <summary>
    /// Contract for the per-project data type: Initialize sets up a fresh object, ValidateAtLoad
    /// checks a deserialized one, and Walk dumps its contents to the log.
    /// </summary>
    public interface IProjectData
    {
        /// <summary>
        /// Called only on a newly constructed instance, when no stored data could be read for the
        /// project.
        /// </summary>
        void Initialize(Project project);

        /// <summary>
        /// Called only on instances produced by deserialization, before they enter the table.
        /// </summary>
        void ValidateAtLoad();

        /// <summary>
        /// Called by WalkAll, and after a load or before a save when _log is set.
        /// </summary>
        void Walk();
    }

    /// <summary>
    /// new() lets Load build a default T, and the class constraint allows the "as T" cast and the
    /// null returns that mean "not loaded".
    /// </summary>
    public class ProjectRepository<T>
        where T : class, IProjectData, new()
    {
        //---------- private data ----------
        private DTE2 _dte2;
        private System.IServiceProvider _serviceProvider;
        
        /// <summary>
        /// Projects sharing a name share one entry; Load sees the existing entry and returns
        /// without adding a second.
        /// </summary>
        private Dictionary<String, T> _projectDataStores = new Dictionary<string, T>();
        // key = project.Name

        private bool _log;
        /// <summary>
        /// True only when both constructor checks pass; every public load, save and lookup returns
        /// at once while it is false.
        /// </summary>
        private bool _ok;
        /// <summary>
        /// Appended to the data file path as "file:stream" by StreamManager.
        /// </summary>
        private string _streamName = "";





        //----------------------------------
        // public enter point:
        //----------------------------------
        private ProjectRepository() { }

        /// <summary>
        /// On a bad argument the constructor logs and returns with _ok still false, leaving the
        /// repository inert rather than throwing.
        /// </summary>
        public ProjectRepository(DteAdapter dteAdapter, string streamName)
        {
            if (streamName == null || streamName.Length == 0)
            {
                Xout.LogExc("ProjectRepository: null or empty streamName, it's illegal", null);
                return;
            }

            if (dteAdapter.DTE2 == null)
            {
                Xout.LogExc("ProjectRepository: null dte2, it's illegal", null);
                return;
            }

            _ok = true;
            _dte2 = dteAdapter.DTE2;
            _serviceProvider = dteAdapter.ServiceProvider;
            _streamName = streamName;
        }

        //----------------------------------
        // walking:
        //----------------------------------
        public void WalkAll()
        {
            // Does not check _ok; on an empty table it walks nothing.
            foreach (KeyValuePair<String, T> item in _projectDataStores)
            {
                Xout.LogInf("WALKING DATASTORE");
                T data = item.Value;
                data.Walk();
            }
        }

        //----------------------------------
        // navigation:
        //----------------------------------
        public IEnumerable<T> ProjectDataStores
        {
            // A live view, so entries appear after Load and disappear after a save.
            get { return _projectDataStores.Values; }
        }

        public T GetProjectData(Project project)
        {
            // Null means the repository is inert, the project is null, or the project has no entry
            // yet.
            if (!_ok || project == null)
                return null;

            T result;
            if (_projectDataStores.TryGetValue(project.Name, out result))
                return result;
            else
                return null;
        }

        //----------------------------------
        // data communications and storage:
        //----------------------------------
        public void LoadAll()
        {
            if (!_ok)
                return;

            // Clearing first makes every listed project read again from storage instead of keeping
            // objects already in memory.
            _projectDataStores.Clear();

            List<Project> projects = Support.GetLegalProjects(_dte2);
            foreach (Project project in projects)
                Load(project);
        }

        public void Load(Project project)
        {
            if (!_ok || project == null)
                return;

            // An existing entry is kept as is, which also keeps the Dictionary.Add calls below
            // from meeting a duplicate key.
            T data = GetProjectData(project);
            if (data != null)
                return;

            string filename = _GetDataStoreFileName(project);
            // With no usable file name the project gets no entry at all, so GetProjectData keeps
            // returning null for it.
            if (filename.Length == 0)
                return;

            if (File.Exists(filename))
            {
                // Read returns null when the named stream cannot be opened; a null or zero-length
                // result falls through to a fresh default object.
                using (MemoryStream stream = StreamManager.Read(filename, _streamName))
                {
                    if (stream != null && stream.Length > 0)
                    {
                        data = null;

                        DataContractSerializer des = new DataContractSerializer(typeof(T));
                        try
                        {
                            // A wrong type yields null through "as T", and a thrown exception is
                            // logged; both cases fall through to the default object.
                            data = des.ReadObject(stream) as T;
                        }
                        catch (Exception ex)
                        {
                            Xout.LogExc("File {0}, stream {1}", ex, filename, _streamName);
                        }

                        if (data != null)
                        {
                            data.ValidateAtLoad();
                            if (_log)
                                Xout.LogInf(">>>> LOADED FROM STORAGE:");
                            if (_log)
                                data.Walk();
                            _projectDataStores.Add(project.Name, data);
                            return;
                        }
                    }
                }
            }

            // Reached when the file is missing, the stream is missing or empty, or deserialization
            // failed.
            data = new T();
            data.Initialize(project);
            _projectDataStores.Add(project.Name, data);
        }

        public void SaveAll()
        {
            if (!_ok)
                return;

            // Only projects that are both listed now and present in the table are saved; table
            // entries for projects no longer listed are skipped.
            List<Project> projects = Support.GetLegalProjects(_dte2);
            T data;
            foreach (Project project in projects)
            {
                data = GetProjectData(project);
                if (data != null)
                    _Save(project, data);
            }
        }

        public void Save(Project project)
        {
            if (!_ok)
                return;

            // A null project gives null here, so nothing is saved.
            T data = GetProjectData(project);
            if (data != null)
                _Save(project, data);
        }

        private void _Save(Project project, T data)
        {
            if (_projectDataStores == null || project == null)
                return;

            if (data == null)
                data = GetProjectData(project);
            if (data == null)
                return;

            string filename = _GetDataStoreFileName(project);
            if (filename.Length == 0)
                return;

            MemoryStream stream = new MemoryStream();

            DataContractSerializer ser = new DataContractSerializer(typeof(T));
            if (_log)
                Xout.LogInf("<<<< SAVING TO STORAGE:");
            if (_log)
                data.Walk();
            // The whole object is serialized into memory first and then handed to
            // StreamManager.Write, which writes it into the named stream of filename.
            ser.WriteObject(stream, data);
            StreamManager.Write(stream, filename, _streamName);

            // Remove the project from the table.
            _projectDataStores.Remove(project.Name);

            // Because the entry was just removed, this Load does not return early: it reads the
            // saved data back, walks it into the log and adds it to the table again.
            if (_log)
                Xout.LogInf("<<<< THIS IS WHAT WENT TO STORAGE:");
            if (_log)
                this.Load(project);
        }

        /// <summary>
        /// Prefers the application-data file named by the project GUID, for example an id would
        /// give "...\SyvoRix\VS10x\{GUID}.vs10x"; falls back to "&lt;project path&gt;.vs10x" when
        /// no GUID is available or the folder cannot be created. Returns empty when neither is
        /// known.
        /// </summary>
        private String _GetDataStoreFileName(Project project)
        {
            if (project == null)
                return String.Empty;

            // Any exception from reading FullName leaves it empty, and then the legacy path beside
            // the project is empty too.
            String FullName = String.Empty;
            try { FullName = project.FullName; }
            catch { }

            String dataStoreFileName = String.Empty;
            // For example, a project at C:\src\App\App.csproj gives the legacy path
            // C:\src\App\App.csproj.vs10x.
            if (FullName.Length > 0)
                dataStoreFileName = String.Format("{0}.vs10x", FullName);

            String projectGuid = _GetProjectGuid(project);
            // The format adds literal text, so appDataDir is never empty and the test below turns
            // on whether a GUID was found.
            String appDataDir = String.Format(@"{0}\SyvoRix\VS10x\", System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData));

            if (projectGuid.Length > 0 && appDataDir.Length > 0)
            {
                if (!Directory.Exists(appDataDir))
                    try { Directory.CreateDirectory(appDataDir); }
                    catch
                    {
                        // If the folder cannot be created, the legacy path is returned instead,
                        // and it may be empty.
                        return dataStoreFileName;
                    }

                String originalApplicationDataFilename = String.Format("{0}{1}.vs10x", appDataDir, projectGuid);

                // Move the potential legacy .vs10x file next to the project to its designated position.

                if (!File.Exists(originalApplicationDataFilename) && File.Exists(dataStoreFileName))
                {
                    try
                    {
                        File.Copy(dataStoreFileName, originalApplicationDataFilename);
                        if (File.Exists(originalApplicationDataFilename))
                            File.Delete(dataStoreFileName);
                    }
                    catch
                    {
                    }
                }

                return String.Format("{0}{1}.vs10x", appDataDir, projectGuid);
            }

            return dataStoreFileName;
        }

        /// <summary>
        /// Looks up the project's IVsHierarchy through the SVsSolution service using FullName as
        /// the unique name, then reads the root item's project ID GUID and formats it as upper-case
        /// "D" text: 32 hex digits with hyphens and no braces. Returns empty on any exception, on a
        /// missing service or hierarchy, or on Guid.Empty.
        /// </summary>
        private String _GetProjectGuid(EnvDTE.Project project)
        {
            try
            {
                String fullName;
                try { fullName = project.FullName; }
                catch { fullName = String.Empty; }

                if (fullName.Length > 0)
                {
                    IVsSolution sol = _serviceProvider.GetService(typeof(SVsSolution)) as IVsSolution;
                    if (sol != null)
                    {
                        IVsHierarchy hierarchy = null;
                        sol.GetProjectOfUniqueName(fullName , out hierarchy);
                        if (hierarchy != null)
                        {
                            Guid guid = Guid.Empty;
                            hierarchy.GetGuidProperty(VSConstants.VSITEMID_ROOT, (int)__VSHPROPID.VSHPROPID_ProjectIDGuid, out guid);
                            if (guid != Guid.Empty)
                                return guid.ToString("D").ToUpper();
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                Xout.LogExc("Exception in _GetProjectGuid", ex);
            }

            return String.Empty;
        }
    }
}
