/*
 * Downloads an update-description text over HTTP and keeps it for the caller. The constructor puts
 * the host objects and settings into Globals and loads Options, so it must run before IsEnabled or
 * GetInformation read them. Shutdown writes the options back and releases the static objects.
 * GetInformation applies a manually configured proxy and reads the response as ASCII. On success
 * it resets Options.FailureNo and stores the text behind GetUpdateInformation; failures raise
 * FailureNo, which TreatException uses to offer turning off automatic checks after repeated
 * failures.
 */
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.WebUpdate
{
      using System;
      using System.Net;
      using System.Text;
      using System.Windows.Forms;

      public class ConnectToServer
      {
            /// <summary>
            /// Stays empty until a GetInformation call succeeds; a failed call leaves the last
            /// stored text in place.
            /// </summary>
            private string m_getUpdateInformation = "";

            public ConnectToServer(EnvDTE80.DTE2 oDTE, EnvDTE.AddIn AddinObject, DraraRen.CAppSettings oAppHKCU, DraraRen.CAppSettings oAppHKLM)
            {
                  Globals.DteMain = oDTE;
                  Globals.oAppHKCU = oAppHKCU;
                  Globals.oAppHKLM = oAppHKLM;
                  Globals.addin = AddinObject;

                  Options.GetOptions();
            }

            public void Shutdown()
            {
                  // Saving here writes back both the Enable choice TreatException may have made
                  // and the current FailureNo count.
                  Options.SetOption();
                  Globals.ShutdownStaticObjects();
            }

            public bool IsEnabled()
            {
                  return Options.Enable;
            }

            public bool GetInformation()
            {
                  bool bSucceeded = true;
                  const string URL = "http://updates.example/CS12.upd";
                  var UpdateInformation = new StringBuilder();
                  var RecData = new byte[8192];
                  string returnString = null;

                  // Create runs before the try, so an exception it throws goes to the caller
                  // instead of the handlers below.
                  var httpWReq = (HttpWebRequest) WebRequest.Create(URL);
                  try
                  {
                        // The proxy is replaced only for a manual configuration; otherwise the
                        // request keeps its default proxy. Address and Port are joined with a
                        // colon, so "proxy" and "8080" give "proxy:8080", and a string WebProxy
                        // can't parse lands in the UriFormatException handler.
                        if (Options.ConfigType == Options.ConfigurationType.Manually)
                        {
                              var proxyObject = new WebProxy(Options.Address + ":" + Options.Port);

                              if (Options.AuthenticationReq)
                                    proxyObject.Credentials = new NetworkCredential(Options.UserName, Options.Password);

                              httpWReq.Proxy = proxyObject;
                        }
                  }
                  catch (UriFormatException uri)
                  {
                        bSucceeded = false;
                        Options.FailureNo += 1;
                        ShowException(uri);
                  }
                  catch (WebException wex)
                  {
                        bSucceeded = false;
                        Options.FailureNo += 1;
                        TreatException(wex);
                  }
                  catch (Exception ex)
                  {
                        // Unexpected exceptions fail the call without raising FailureNo, so they
                        // never count toward the disable prompt.
                        bSucceeded = false;
                        ShowException(ex);
                  }

                  if (bSucceeded)
                        try
                        {
                              using (HttpWebResponse httpWRes = (HttpWebResponse) httpWReq.GetResponse())
                              using (System.IO.Stream resStream = httpWRes.GetResponseStream())
                              {
                              int count = 0;

                              do
                              {
                                    // Read returns 0 at the end of the stream, which ends the
                                    // loop; each chunk of up to 8192 bytes is decoded as ASCII on
                                    // its own.
                                    count = resStream.Read(RecData, 0, RecData.Length);
                                    if (count != 0)
                                    {
                                          returnString = Encoding.ASCII.GetString(RecData, 0, count);
                                          UpdateInformation.Append(returnString);
                                    }
                              } while (count > 0);
                              }
                        }
                        catch (WebException wex)
                        {
                              // Only a WebException is handled during the read; other exceptions
                              // from the response or stream reach the caller.
                              bSucceeded = false;
                              Options.FailureNo += 1;
                              TreatException(wex);
                        }

                  if (bSucceeded)
                  {
                        // A success ends the failure streak, so the prompt again needs three
                        // failures in a row.
                        Options.FailureNo = 0;
                        m_getUpdateInformation = UpdateInformation.ToString();
                  }

                  return bSucceeded;
            }

            private void TreatException(WebException wex)
            {
                  if (!SyvoRix.CodeSMART10.Globals.Utils.bManualUpdateActivated)
                  {
                        // The caller has already raised FailureNo, so during automatic checks the
                        // first and second failures show the error, and the third (count 3) resets
                        // the count and asks instead.
                        if (Options.FailureNo > 2)
                        {
                              Options.FailureNo = 0;

                              DialogResult result =
                                    MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd),
                                                    "CodeSMART encountered problems repeatedly while trying to connect to the internet. Would you like to disable the automatic check for updates?" +
                                                    Environment.NewLine + Environment.NewLine +
                                                    "Note: If desired, you will be able to re-enable it by accessing the 'General/Web Update' section in the CodeSMART Control Panel.",
                                                    "CodeSMART", MessageBoxButtons.YesNo,
                                                    MessageBoxIcon.Exclamation,
                                                    MessageBoxDefaultButton.Button1);

                              // Yes turns automatic checks off; No sets Enable back to true.
                              Options.Enable = !(result == DialogResult.Yes);
                        }
                        else
                              ShowException(wex);
                  }
                  else
                  {
                        // For a manual check the increment just made is undone, so manual attempts
                        // don't add to the automatic failure streak.
                        Options.FailureNo -= 1;
                        ShowException(wex);
                  }
            }

            public string GetUpdateInformation
            {
                  get { return m_getUpdateInformation; }
            }

            private void ShowException(Exception ex)
            {
                  MessageBox.Show(new HWndWrapper(Globals.DteMain.MainWindow.HWnd),
                                  "CodeSMART has encountered difficulties while checking for updates. Problem details follow:" +
                                  Environment.NewLine + "[ " + ex.Message + " ]" + Environment.NewLine + Environment.NewLine +
                                  "Please make sure you have a valid connection to the internet. If you are connecting through a proxy, make sure you set up the appropriate information in the CodeSMART Control Panel.",
                                  "CodeSMART WebUpdate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                                  MessageBoxDefaultButton.Button1);
            }
      }
}
