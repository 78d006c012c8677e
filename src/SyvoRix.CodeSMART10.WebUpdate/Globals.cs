/*
 * Holds references shared across the add-in: the DTE2 automation object, the AddIn and two
 * DraraRen.CAppSettings objects. Callers assign them, and ShutdownStaticObjects clears them
 * together. It also builds a mailto URI and opens it through Process.Start.
 */
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART10.WebUpdate
{
      internal static class Globals
      {
            public static DTE2 DteMain
            {
                  get;
                  set;
            }

            public static AddIn addin
            {
                  get;
                  set;
            }

            public static DraraRen.CAppSettings oAppHKLM
            {
                  get;
                  set;
            }

            public static DraraRen.CAppSettings oAppHKCU
            {
                  get;
                  set;
            }

            /// <summary>
            /// Nulls all four shared references, so anything that reads them afterwards, such as
            /// Options.GetOptions, fails until they are assigned again.
            /// </summary>
            internal static void ShutdownStaticObjects()
            {
                  Globals.DteMain = null;
                  Globals.addin = null;
                  Globals.oAppHKCU = null;
                  Globals.oAppHKLM = null;
            }

            public static void CreateNewMailMessage(string recipientAddress, string CCrecipientAddress, string subject, string body)
            {
                  // Each part is added only when non-empty, and a null argument throws on Length;
                  // recipient R, subject S and empty cc and body give mailto:R?subject=S.
                  string xSubject = (subject.Length > 0) ? "?subject=" + subject : "";
                  string xCc = (CCrecipientAddress.Length > 0) ? "&cc=" + CCrecipientAddress : "";
                  string xBody = (body.Length > 0) ? "&body=" + body : "";

                  string mailString = "mailto:" + recipientAddress + xSubject + xCc + xBody;

                  System.Diagnostics.Process p = new System.Diagnostics.Process();

                  p.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal;
                  p.StartInfo.FileName = mailString;

                  p.Start();
            }
      }
}
