// Stand-in for COM class registration, which this machine doesn't have. Register loads libole32.so (ole32.c,
// built beside this assembly) and hands it the handler below; Mono's CoCreateInstance for a [ComImport] class
// then reaches it. The handler makes the stand-in class of the program whose [Guid] is the CLSID (a class
// that isn't itself [ComImport]) and answers with its interface pointer, so the calls reach the stand-in.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ComStandIns
{
    public static class ComStandIns
    {
        private const int REGDB_E_CLASSNOTREG = unchecked((int)0x80040154);

        private delegate int CreateHandler(ref Guid clsid, ref Guid iid, out IntPtr ppv);
        private delegate void SetHandler(CreateHandler handler);

        private static CreateHandler handler;

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlopen(string file, int mode);

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlsym(IntPtr library, string name);

        // Tests of several classes run at once: threads that register at once return once the handler is in place,
        // and it counts as registered only once the shim holds it.
        public static void Register()
        {
            lock (typeof(ComStandIns))
            {
                if (handler != null)
                    return;
                string file = Path.Combine(Path.GetDirectoryName(typeof(ComStandIns).Assembly.Location), "libole32.so");
                // RTLD_NOW | RTLD_GLOBAL: Mono's own lookup of "ole32" then finds this library by its soname.
                IntPtr library = dlopen(file, 0x2 | 0x100);
                if (library == IntPtr.Zero)
                    throw new DllNotFoundException(file);
                CreateHandler create = Create;
                ((SetHandler)Marshal.GetDelegateForFunctionPointer(dlsym(library, "SetCoCreateInstanceHandler"), typeof(SetHandler)))(create);
                handler = create;
            }
        }

        private static Type Find(IEnumerable<Assembly> assemblies, Guid clsid)
        {
            return assemblies
                .SelectMany(a => { try { return a.GetTypes(); } catch (ReflectionTypeLoadException e) { return e.Types.Where(t => t != null).ToArray(); } })
                .FirstOrDefault(t => { try { return t.IsClass && !t.IsImport && !t.IsAbstract && t.IsDefined(typeof(GuidAttribute), false) && t.GUID == clsid; } catch (FileNotFoundException) { return false; } });
        }

        private static Assembly Load(string file)
        {
            try
            {
                return Assembly.LoadFrom(file);
            }
            catch (Exception e) when (e is BadImageFormatException || e is FileLoadException)
            {
                return null;
            }
        }

        // Synchronized: a creation on another thread that loads the assemblies beside this one can't hide them from both searches.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        private static int Create(ref Guid clsid, ref Guid iid, out IntPtr ppv)
        {
            ppv = IntPtr.Zero;
            Guid wanted = clsid;
            // One list of the loaded assemblies for both looks: another thread may load more in between.
            Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
            Type type = Find(assemblies, wanted);
            if (type == null)
            {
                // Not loaded yet: the program's other assemblies, beside this one.
                var loaded = assemblies.Where(a => !a.IsDynamic).Select(a => Path.GetFileName(a.Location)).ToList();
                string folder = Path.GetDirectoryName(typeof(ComStandIns).Assembly.Location);
                type = Find(Directory.GetFiles(folder, "*.dll").Where(f => !loaded.Contains(Path.GetFileName(f))).Select(Load).Where(a => a != null), wanted);
            }
            if (type == null)
                return REGDB_E_CLASSNOTREG;
            IntPtr unknown = Marshal.GetIUnknownForObject(Activator.CreateInstance(type));
            try
            {
                return Marshal.QueryInterface(unknown, ref iid, out ppv);
            }
            finally
            {
                Marshal.Release(unknown);
            }
        }
    }
}
