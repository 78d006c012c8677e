/*
 * Checks colour properties of a form designer and reports them through the Issue event. Process
 * tests the root component first, then each control in DesignerWrapper.Controls. For every
 * property of type System.Drawing.Color, reflection reads its value and the NonSysExceptions table
 * is searched by property name; a matching row exempts that property from all checks. Properties
 * with no matching row are reported when they hold a non-system colour. When the options are on,
 * ForeColor and BackColor are also compared with an expected colour stored per type, and fall back
 * to ControlText and Control when the type has no row. All tables are read from Globals.dbTeam,
 * which must be open before Process runs.
 */
using System;
using System.Drawing;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    /// <summary>
    /// Checks colour properties of the root designer and of each control. A colour is reported when
    /// it is not a system colour, and, when the options are on, when ForeColor or BackColor differs
    /// from the expected value stored for the control's type.
    /// </summary>
    internal class RuleColor : IRule
    {
        /// <summary>
        /// Each rule declares its own nested delegate type, so a subscriber must attach a handler
        /// that matches RuleColor.IssueEventHandler.
        /// </summary>
        public delegate void IssueEventHandler(Object sender, IssueEventArgs args);
        /// <summary>
        /// Issues are raised synchronously while Process runs, so handlers must be attached before
        /// Process is called to receive them.
        /// </summary>
        public event IssueEventHandler Issue;
        /// <summary>
        /// Category of the non-system colour test, used by both the root and the control checks.
        /// One property can be reported under this category and under one of the two below.
        /// </summary>
        private const string S_CATEGORY = "Properties that represent colors and appear to be set to non-system color values";
        /// <summary>
        /// Category of the per-type ForeColor comparison, used whether the expected value comes
        /// from a table row or from the ControlText default.
        /// </summary>
        private const string S_CATEGORY_FORECOLOR = "ForeColor properties with nonstandard value";
        /// <summary>
        /// Category of the per-type BackColor comparison, used for the table row and for the
        /// Control default alike.
        /// </summary>
        private const string S_CATEGORY_BACKCOLOR = "BackColor properties with nonstandard value";

        /// <summary>
        /// Supplies the controls, the designer host and the project names written into each issue.
        /// The constructor does not check it for null, and the rest of the class uses it without a
        /// check.
        /// </summary>
        private DesignerWrapper m_designerWrapper = null;
        /// <summary>
        /// When false, ForeColor gets only the non-system test and the per-type lookups are
        /// skipped.
        /// </summary>
        private bool m_bAnalyzeForeColor;
        /// <summary>
        /// When false, BackColor gets only the non-system test and the per-type lookups are
        /// skipped.
        /// </summary>
        private bool m_bAnalyzeBackColor;

        public RuleColor(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            // The option flags are read once here, so an options change takes effect only for a
            // new rule instance.
            m_bAnalyzeBackColor = Options._OtherBackColor;
            m_bAnalyzeForeColor = Options._OtherForeColor;
        }

        /// <summary>
        /// Handlers run on the caller's thread, inside TestControl or TestDesigner. An exception
        /// thrown by a handler passes through the finally blocks there, which close the recordsets,
        /// and then leaves Process.
        /// </summary>
        protected virtual void OnIssue(IssueEventArgs e)
        {
            if (Issue != null)
            {
                Issue(this, e);
            }
        }

        /// <summary>
        /// One progress unit per control. This reads Controls.Count without the null check that
        /// Process makes.
        /// </summary>
        public long EstimateProgressTotalRequirement()
        {
            // The root component that TestDesigner checks adds no unit, so a designer with three
            // controls reports 3.
            return m_designerWrapper.Controls.Count;
        }

        /// <summary>
        /// The root designer is tested before the controls, so it is tested even when Controls is
        /// null. The method returns 0 only for a null control list, and 1 otherwise.
        /// </summary>
        public int Process()
        {
            /*--------------------------------test designer-----------------------------------*/			
            TestDesigner();

            /*------------------------------test every control---------------------------------*/
            if (m_designerWrapper.Controls == null) return 0;

            // An index loop over Controls. The explicit cast below throws if an element is not a
            // ControlWrapperRules.
            for (int i = 0; i < m_designerWrapper.Controls.Count; i++)
            {
                ControlWrapperRules controlX = (ControlWrapperRules)m_designerWrapper.Controls[i];

                // Each call opens and closes its own recordsets, so no DAO state carries over from
                // one control to the next.
                TestControl(controlX);
			
            } // for i

            // Issues are not counted. The result is 1 whether or not any issue was raised.
            return 1;

        } // Process

        /// <summary>
        /// Doubles single quotes so a value can sit inside a quoted literal in a DAO filter or
        /// query, for example O'Brien becomes O''Brien. A null value stays null.
        /// </summary>
        private static string SqlQuote(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Reports colour issues for one control. If the component cannot be read, the control is
        /// skipped without a message.
        /// </summary>
        private void TestControl(ControlWrapperRules control)
        {
            System.ComponentModel.IComponent component;

            try
            {
                // The Component getter can throw, so that case is treated as a control with
                // nothing to check.
                component = control.Component;
            } 
            catch
            {
                return ;
            }
            // GetType returns the runtime type, so properties added by a derived control class are
            // included. GetProperties returns only public properties.
            Type type = component.GetType();
            System.Reflection.PropertyInfo[] properties = type.GetProperties();

            // Declared null before the try so that the finally block can attempt to close each one
            // even when an open fails partway.
            DAO.Recordset dbRecordset = null;
            DAO.Recordset fileRecordset1 = null;
            DAO.Recordset fileRecordset2 = null;
            DAO.Recordset fileRecordset3 = null;
            DAO.Recordset fileRecordset4 = null;

            try
            {
                try
                {
                    // All five recordsets are opened for each control, and they are closed again
                    // in the finally block for that control. The four exception queries keep only
                    // rows for the running environment version.
                    dbRecordset = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "NonSysExceptions", DAO.RecordsetTypeEnum.dbOpenDynaset);
                    // ExceptedControls lists control types whose BackColor skips the per-type
                    // check. The version is quoted by SqlQuote so that it can sit inside the
                    // quoted literal.
                    fileRecordset1 = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM ExceptedControls WHERE VSVersion = '" + SqlQuote(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
                    // ExceptedControlsFore is the ForeColor counterpart of ExceptedControls.
                    fileRecordset2 = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM ExceptedControlsFore WHERE VSVersion = '" + SqlQuote(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
                    // ForeExceptions holds the expected ForeColor for each control type, read from
                    // its ForeColor column.
                    fileRecordset3 = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM ForeExceptions WHERE VSVersion = '" + SqlQuote(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
                    // BackExceptions holds the expected BackColor for each control type, read from
                    // its BackColor column.
                    fileRecordset4 = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM BackExceptions WHERE VSVersion = '" + SqlQuote(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
                }
                catch (Exception e)
                {
                    // Reports through the shared Utils helper with the exception attached. Nothing
                    // is rethrown, so Process moves on to the next control.
                    SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Could not open a required table.", e);
                    // Any one table failing to open skips this control entirely. The finally block
                    // still closes whatever was opened.
                    return;
                }


                // Each property is handled in turn. The continue statements below skip only the
                // rest of the current property.
                foreach (System.Reflection.PropertyInfo prop in properties)
                {
                    // Only properties that pass the wrapper's HasThisPropertyAndBrowsable check by
                    // name are examined. The root designer path in TestDesigner has no such
                    // filter.
                    if (control.HasThisPropertyAndBrowsable(prop.Name))
                    {
                        // The property type is compared by name, so only properties declared
                        // exactly as System.Drawing.Color are checked.
                        if (prop.PropertyType.ToString().Equals("System.Drawing.Color"))
                        {
                            // The unbox works because the property type was just confirmed to be
                            // Color. GetValue is not wrapped here, so an exception from the getter
                            // leaves through the finally block.
                            Color color = (Color)prop.GetValue(component, null);
                            // Color.Empty is treated as "not set" and is never reported.
                            if (color != Color.Empty)
                            {
                                // The control lookup filters NonSysExceptions by the property
                                // name, as the designer lookup does.
                                string filter = "Property = '" + SqlQuote(prop.Name) + "'";
                                // FindFirst moves to the first row that matches, or sets NoMatch.
                                // For example, a NonSysExceptions row with Property = 'BackColor'
                                // turns off every check of BackColor on every control, including
                                // the per-type one.
                                dbRecordset.FindFirst(filter);
                                if (dbRecordset.NoMatch)
                                {
                                    // The non-system report comes before the per-type checks, so
                                    // one property can raise both a non-system issue and a
                                    // nonstandard issue.
                                    if (!color.IsSystemColor)
                                    {
                                        // The message names the control by ComponentName. That
                                        // name is also passed as the last argument, so the issue
                                        // can point at the control.
                                        string message = "The <" + control.ComponentName + "> control has a non-system value for the <" +
                                            prop.Name + "> property";
                                        IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                  m_designerWrapper.ProjectItemName,
                                                                                  m_designerWrapper.ProjectItemPath,
                                                                                  message,
                                                                                  S_CATEGORY,
                                                                                  ESeverity.Moderate,
                                                                                  control.ComponentName);
                                        OnIssue(args);
                                    }
                                    // A control type listed in ExceptedControls skips the rest of
                                    // the checks for BackColor. The continue moves on to the next
                                    // property, not the next control.
                                    if (m_bAnalyzeBackColor && prop.Name == "BackColor")
                                    {
                                        // The control type is matched by its namespace-qualified
                                        // runtime name, read again through control.Component
                                        // rather than the local component.
                                        filter = "FullName = '" + SqlQuote(control.Component.GetType().ToString()) + "'";
                                        fileRecordset1.FindFirst(filter);
                                        if (!fileRecordset1.NoMatch)
                                            continue;
                                    }
                                    
                                    // In the same way, a type listed in ExceptedControlsFore skips
                                    // the rest of the checks for ForeColor.
                                    if (m_bAnalyzeForeColor && prop.Name == "ForeColor")
                                    {
                                        filter = "FullName = '" + SqlQuote(control.Component.GetType().ToString()) + "'";
                                        fileRecordset2.FindFirst(filter);
                                        if (!fileRecordset2.NoMatch)
                                            continue;
                                    }

                                    // Only ForeColor and BackColor get a per-type check. Any other
                                    // Color property gets only the non-system test above.
                                    switch (prop.Name)
                                    {
                                        case "ForeColor":
                                        {
                                            // With the ForeColor option off, this case does
                                            // nothing and the loop moves on.
                                            if (!m_bAnalyzeForeColor)
                                                break;

                                            // If the ForeExceptions recordset is missing, the
                                            // per-type check and the ControlText default are both
                                            // skipped.
                                            if (fileRecordset3 == null)
                                                break;

                                            // True once a ForeExceptions row is found for the
                                            // type, whether or not that row raised an issue.
                                            bool bIssued = false;
                                            filter = "FullName = '" + SqlQuote(control.Component.GetType().ToString()) + "'";
                                            try
                                            {
                                                // MoveFirst on an empty recordset throws. That error
                                                // is ignored because FindFirst then simply sets
                                                // NoMatch.
                                                fileRecordset3.MoveFirst();
                                            }
                                            catch
                                            {
                                            }
                                            // FindFirst searches the whole recordset, so the
                                            // result does not depend on where an earlier control's
                                            // search left the cursor.
                                            fileRecordset3.FindFirst(filter);
                                            if (!fileRecordset3.NoMatch)
                                            {
                                                // The stored expected colour is a Win32 COLORREF
                                                // integer. Matching is done by Color.Name, so a
                                                // named colour and the same ARGB value can still
                                                // differ.
                                                int colorValue = (int)fileRecordset3.Fields["ForeColor"].Value;
                                                // FromWin32 reads the integer as a COLORREF in
                                                // 0x00BBGGRR order. For example, 0x000000FF gives
                                                // R=255, G=0, B=0. The cast to int throws if the
                                                // field holds a different type.
                                                Color exceptedColor = System.Drawing.ColorTranslator.FromWin32(colorValue);
                                                // A mismatch raises one issue. When the names match,
                                                // no issue is raised, yet bIssued is still set
                                                // below.
                                                if (!exceptedColor.Name.Equals(color.Name))
                                                {
                                                    string message = "The <" + control.ComponentName +
                                                                     "> control has a nonstandard value for the <" + prop.Name +
                                                                     "> property";
                                                    IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                              m_designerWrapper.ProjectItemName,
                                                                                              m_designerWrapper.ProjectItemPath,
                                                                                              message,
                                                                                              S_CATEGORY_FORECOLOR,
                                                                                              ESeverity.Moderate,
                                                                                              control.ComponentName);
                                                    OnIssue(args);
                                                }
                                                // Once the type has a stored expected colour, that
                                                // row alone decides the result, and the ControlText
                                                // default below is not used.
                                                bIssued = true;
                                            }
                                            // Without a row for the type, any ForeColor other than
                                            // ControlText is reported.
                                            if (!bIssued && color.Name != "ControlText")
                                            {
                                                string message = "The <" + control.ComponentName +
                                                                 "> control has a nonstandard value for the <" + prop.Name +
                                                                 "> property";
                                                IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                          m_designerWrapper.ProjectItemName,
                                                                                          m_designerWrapper.ProjectItemPath,
                                                                                          message,
                                                                                          S_CATEGORY_FORECOLOR,
                                                                                          ESeverity.Moderate,
                                                                                          control.ComponentName);
                                                OnIssue(args);
                                            }
                                            // Leaves the switch only. The foreach goes on to the
                                            // next property.
                                            break;
                                        }
                                        case "BackColor":
                                        {
                                            // This case uses the BackColor option and
                                            // BackExceptions. It mirrors the ForeColor case, with
                                            // Control as the default colour instead of
                                            // ControlText.
                                            if (m_bAnalyzeBackColor && fileRecordset4 != null)
                                            {
                                                // Set when BackExceptions has a row for the type, so
                                                // the Control default below is not used.
                                                bool bIssued = false;
                                                // Built from the runtime type name, the same way as
                                                // the ExceptedControls lookup above.
                                                filter = "FullName = '" + SqlQuote(control.Component.GetType().ToString()) + "'";
                                                try
                                                {
                                                    // Moves to the first row before searching. An empty
                                                    // recordset throws here, and that error is ignored
                                                    // just as in the ForeColor case.
                                                    fileRecordset4.MoveFirst();
                                                }
                                                catch
                                                {
                                                }
                                                fileRecordset4.FindFirst(filter);
                                                if (!fileRecordset4.NoMatch)
                                                {
                                                    // The stored BackColor is converted with FromWin32
                                                    // and compared by Color.Name, in the same way as
                                                    // ForeColor.
                                                    Color exceptedColor = System.Drawing.ColorTranslator.FromWin32((int)fileRecordset4.Fields["BackColor"].Value);
                                                    if (!exceptedColor.Name.Equals(color.Name))
                                                    {
                                                        string message = "The <" + control.ComponentName + "> control has a nonstandard value for the <" + prop.Name + "> property";
                                                        IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                                  m_designerWrapper.ProjectItemName,
                                                                                                  m_designerWrapper.ProjectItemPath,
                                                                                                  message,
                                                                                                  S_CATEGORY_BACKCOLOR,
                                                                                                  ESeverity.Moderate,
                                                                                                  control.ComponentName);
                                                        OnIssue(args);
                                                    }
                                                    // A matching row means the stored colour alone
                                                    // decides the outcome for this property.
                                                    bIssued = true;
                                                }
                                                // Without a row for the type, any BackColor other
                                                // than Control is reported.
                                                if (!bIssued && color.Name != "Control")
                                                {
                                                    // Without a stored row, any BackColor other than
                                                    // Control is reported under the BackColor category.
                                                    string message = "The <" + control.ComponentName + "> control has a nonstandard value for the <" + prop.Name + "> property";
                                                    IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                              m_designerWrapper.ProjectItemName,
                                                                                              m_designerWrapper.ProjectItemPath,
                                                                                              message,
                                                                                              S_CATEGORY_BACKCOLOR,
                                                                                              ESeverity.Moderate,
                                                                                              control.ComponentName);

                                                    OnIssue(args);
                                                }
                                            } // if
                                            break;
                                        } // "BackColor"


                                        // Other Color properties fall through here, since the
                                        // non-system test has already handled them.
                                        default:
                                            break;
                                    } // switch
                                }
                            }
                        }
                    }
                }
            }
            finally
            {
                // The close order does not matter, because each Close is independent of the
                // others.
                try
                {
                    // Each Close is wrapped on its own so that a null or failed recordset does not
                    // stop the others from closing.
                    fileRecordset3.Close();
                }
                catch
                {
                }
            
                try
                {
                    fileRecordset4.Close();
                }
                catch
                {
                }
                try
                {
                    fileRecordset1.Close();
                }
                catch
                {
                }
                try
                {
                    fileRecordset2.Close();
                }
                catch
                {
                }
                try
                {
                    // Closed last. This is the NonSysExceptions recordset that every property
                    // lookup above used.
                    dbRecordset.Close();
                }
                catch
                {
                }
            }
        }

	    
        /// <summary>
        /// Checks colour properties of the root component. Unlike the control check, it opens the
        /// Fore and Back exception tables without a version filter.
        /// </summary>
        private void TestDesigner()
        {
            System.ComponentModel.IComponent rootComponent;

            try
            {
                // Reading RootComponent can throw. In that case, or when it is null, the designer
                // check is skipped without a message and Process goes on to the controls.
                rootComponent = m_designerWrapper.DesignerHost.RootComponent;
            } 
            catch
            {
                return ;
            }
            if (rootComponent == null)
            {
                return;
            }
            // The runtime type of the root, for example the form class being designed. Its
            // FullName is later used as the key into ForeExceptions and BackExceptions.
            Type type = rootComponent.GetType();
            System.Reflection.PropertyInfo[] properties = null;
            try
            {
                // Any failure here skips the whole root check, just as a failed RootComponent read
                // does.
                properties = type.GetProperties();
            } 
            catch 
            {
                return ;
            }
            if (properties == null)
            {
                return ;
            }

            DAO.Recordset dbRecordset = null;
            DAO.Recordset fileRecordset1 = null;

            try
            {
                // Only NonSysExceptions is opened up front. ForeExceptions and BackExceptions are
                // opened only when a ForeColor or BackColor property actually reaches its check.
                dbRecordset = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"NonSysExceptions",DAO.RecordsetTypeEnum.dbOpenDynaset);
            }
            catch (Exception e)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Could not open the 'NonSysExceptions' table.", e);
                return;
            }
            // A null recordset is treated like a failed open, but without a message.
            if (dbRecordset == null)
            {
                return;
            }
            
            try
            {
                // Every public Color property of the root type is examined. No browsable filter is
                // applied here, unlike in TestControl.
                foreach (System.Reflection.PropertyInfo prop in properties)
                {
                    string propType;
                    try
                    {
                        propType = prop.PropertyType.ToString();
                    } 
                    catch
                    {
                        // If the property type cannot be read, the empty string makes the property
                        // fail the colour test, so it is skipped.
                        propType = "";
                    }
                    if (propType.Equals("System.Drawing.Color"))
                    {
                        Color color;
                        try
                        {
                            // Unlike the control path, Color.Empty is not filtered out on the
                            // root. It then goes through the same tests as any other colour.
                            color = (Color)prop.GetValue(rootComponent, null);
                        }
                        catch
                        {
                            // A failed GetValue stops checking all remaining root properties, not
                            // just this one.
                            break;
                        }
                        // A NonSysExceptions row for this property name exempts it on the root as
                        // well as on the controls.
                        string filter = "Property = '" + SqlQuote(prop.Name) + "'";
                        dbRecordset.FindFirst(filter);
                        if (dbRecordset.NoMatch)
                        {
                            // On the root, the per-type checks sit in the else branch, so they run
                            // only for system colours. For example, a root BackColor of Color.Red
                            // raises only the non-system issue, while a control with the same
                            // value can raise both.
                            if (!color.IsSystemColor)
                            {
                                // The root has no component name, so the message names the project
                                // item and the last argument is an empty string.
                                string message = "The <" + m_designerWrapper.ProjectItemName +
                                                 "> designer has a non-system color value for the <" + prop.Name +
                                                 "> property";
                                IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                          m_designerWrapper.ProjectItemName,
                                                                          m_designerWrapper.ProjectItemPath,
                                                                          message,
                                                                          S_CATEGORY,
                                                                          ESeverity.Moderate,
                                                                          "");
                                OnIssue(args);
                            }
                            else // color is a System Color
                            {
                                // Receives the interned instance when the property name is in the
                                // intern pool. The comparisons below use string equality, so they
                                // match by value.
                                string sPropName;
                                // IsInterned returns null for a property name that is not in the
                                // intern pool. Such a property is skipped here.
                                if (!((sPropName = string.IsInterned(prop.Name)) == null))
                                {
                                    if (sPropName == "ForeColor")
                                    {
                                        if (m_bAnalyzeForeColor)
                                        {
                                            bool bIssued = false;
                                            try
                                            {
                                                // Opened again each time a ForeColor property is
                                                // checked, with no VSVersion filter. Rows for every
                                                // version are therefore searched.
                                                fileRecordset1 = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"ForeExceptions",DAO.RecordsetTypeEnum.dbOpenDynaset);
                                            }
                                                
                                            catch (Exception e)
                                            {
                                                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Could not open the 'ForeExceptions' table.", e);
                                                // A failed open only skips this property, and the
                                                // other properties are still checked.
                                                continue;
                                            }
                                            // Uses type.FullName, while TestControl uses
                                            // GetType().ToString(). Both give the
                                            // namespace-qualified name for an ordinary non-generic
                                            // type.
                                            filter = "FullName = '" + SqlQuote(type.FullName) + "'";
                                            fileRecordset1.FindFirst(filter);
                                            if (!fileRecordset1.NoMatch)
                                            {
                                                // The stored ForeColor is converted with FromWin32,
                                                // the same as in TestControl, and the cast throws if
                                                // the field is not an int.
                                                Color exceptedColor = System.Drawing.ColorTranslator.FromWin32((int)fileRecordset1.Fields["ForeColor"].Value);
                                                // The names are compared in the opposite order from
                                                // TestControl, which does not change the result of
                                                // Equals here.
                                                if (!color.Name.Equals(exceptedColor.Name))
                                                {
                                                    string message = "The <" + m_designerWrapper.ProjectItemName +
                                                                     "> designer has a nonstandard value for the <ForeColor> property";
                                                    IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                              m_designerWrapper.ProjectItemName,
                                                                                              m_designerWrapper.ProjectItemPath,
                                                                                              message,
                                                                                              S_CATEGORY_FORECOLOR,
                                                                                              ESeverity.Moderate,
                                                                                              "");
                                                    OnIssue(args);
                                                }
                                                // A row for the root type replaces the ControlText
                                                // default, even when no issue was raised.
                                                bIssued = true;
                                            }
                                            // The recordset is closed here after each lookup. The
                                            // finally block may then call Close again on the same
                                            // object, and any error from that is ignored.
                                            fileRecordset1.Close();
                                            // Without a stored row, any root ForeColor other than
                                            // the system colour ControlText is reported.
                                            if (!bIssued && color.Name != "ControlText")
                                            {
                                                string message = "The <" + m_designerWrapper.ProjectItemName +
                                                                 "> designer has a nonstandard value for the <ForeColor> property";
                                                IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                          m_designerWrapper.ProjectItemName,
                                                                                          m_designerWrapper.ProjectItemPath,
                                                                                          message,
                                                                                          S_CATEGORY_FORECOLOR,
                                                                                          ESeverity.Moderate,
                                                                                          "");
                                                OnIssue(args);
                                            }
                                        }
                                    }
                                    else if (sPropName == "BackColor")
                                    {
                                        if (m_bAnalyzeBackColor)
                                        {
                                            bool bIssued = false;
                                            try
                                            {
                                                // Opened fresh for each BackColor property, with no
                                                // VSVersion filter, in the same way as
                                                // ForeExceptions above.
                                                fileRecordset1 = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"BackExceptions",DAO.RecordsetTypeEnum.dbOpenDynaset);
                                            }
                                            catch (Exception e)
                                            {
                                                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Could not open the 'BackExceptions' table.", e);
                                                continue;
                                            }
                                            // Searches BackExceptions by the root type's FullName.
                                            filter = "FullName = '" + SqlQuote(type.FullName) + "'";
                                            fileRecordset1.FindFirst(filter);
                                            if (!fileRecordset1.NoMatch)
                                            {
                                                // The stored BackColor is converted with FromWin32
                                                // and compared by Color.Name.
                                                Color exceptedColor = System.Drawing.ColorTranslator.FromWin32((int)fileRecordset1.Fields["BackColor"].Value);
                                                if (!color.Name.Equals(exceptedColor.Name))
                                                {
                                                    string message = "The <" + m_designerWrapper.ProjectItemName +
                                                                     "> designer has a nonstandard value for the <BackColor> property";
                                                    IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                              m_designerWrapper.ProjectItemName,
                                                                                              m_designerWrapper.ProjectItemPath,
                                                                                              message,
                                                                                              S_CATEGORY_BACKCOLOR,
                                                                                              ESeverity.Moderate,
                                                                                              "");
                                                    OnIssue(args);
                                                }
                                                    
                                                // A row for the root type replaces the Control
                                                // default below.
                                                bIssued = true;
                                            }
                                            // Closed before the default check, leaving
                                            // fileRecordset1 pointing at the closed recordset for
                                            // the finally block.
                                            fileRecordset1.Close();
                                            // Without a stored row, any root BackColor other than
                                            // the system colour Control is reported.
                                            if (!bIssued && color.Name != "Control")
                                            {
                                                string message = "The <" + m_designerWrapper.ProjectItemName +
                                                                 "> designer has a nonstandard value for the <BackColor> property";
                                                IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                                          m_designerWrapper.ProjectItemName,
                                                                                          m_designerWrapper.ProjectItemPath,
                                                                                          message,
                                                                                          S_CATEGORY_BACKCOLOR,
                                                                                          ESeverity.Moderate,
                                                                                          "");
                                                OnIssue(args);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            finally
            {
                try
                {
                    // The null check covers the early returns above, where the recordset was never
                    // opened.
                    if (dbRecordset != null)
                    {
                        dbRecordset.Close();
                    }
                }
                catch
                {
                }
                try
                {
                    // Still null when neither ForeColor nor BackColor reached its check. Otherwise
                    // it holds the last recordset opened, which is usually already closed.
                    if (fileRecordset1 != null)
                    {
                        fileRecordset1.Close();
                    }
                }
                catch
                {
                }
            }
        }
    }
}
