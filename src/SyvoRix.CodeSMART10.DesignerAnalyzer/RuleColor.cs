/*
 * Reports Color properties on a designer's root component and on each of its controls whose values
 * are non-system colors or differ from per-type expected colors in the team database. Process runs
 * TestDesigner on the root component first, then TestControl on every entry of the designer's
 * Controls list. Each finding is raised through the Issue event with Moderate severity. Both tests
 * read values by reflection, keep only properties typed System.Drawing.Color, and skip any
 * property name found in the NonSysExceptions table. The ForeColor and BackColor checks run only
 * if the matching option flag was set when the rule was constructed.
 */
using System.Diagnostics;
using System.Windows.Forms;
using System.Reflection;
using System.Drawing; 
using System;
using System.ComponentModel;

using SharedGlobals = SyvoRix.CodeSMART10.Globals;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
	/// <summary>
	/// Checks if the control has a nonsystem, or nonstandard color.
	/// </summary>
	internal class RuleColor : IRule {
		/// <summary>
		/// Issue-calling event.
		/// </summary>
		public event IssueEventHandler Issue;

		/// <summary>
		/// Category for "Color is System Color" rule component.
		/// </summary>
		private const string S_CATEGORY = "Properties that represent colors and appear to be set to non-system color values";

		/// <summary>
		/// Category for ForeColor analysis.
		/// </summary>
		private const string S_CATEGORY_FORECOLOR = "ForeColor properties with nonstandard value";

		/// <summary>
		/// Category for BackColor analysis.
		/// </summary>
		private const string S_CATEGORY_BACKCOLOR = "BackColor properties with nonstandard value";
		
		/// <summary>
		/// The designer being analyzed.
		/// </summary>
		private DesignerWrapper m_designerWrapper;

		/// <summary>
		/// True if should analyze forecolors, false it not.
		/// </summary>
		private bool m_bAnalyzeForeColor = false;

		/// <summary>
		/// True if should analyze backcolors, false it not.
		/// </summary>
		private bool m_bAnalyzeBackColor = false;

		/// <summary>
		/// Constructor for RuleColor.
		/// </summary>
		/// <param name="designerWrapper"></param>
		public RuleColor(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			// The option flags are copied once here. Later changes to Options do not affect this
			// instance.
			m_bAnalyzeBackColor = Options._OtherBackColor;
			m_bAnalyzeForeColor = Options._OtherForeColor;
			
		}//RuleColor2

		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (null != Issue) 
			{
				Issue(this, e);
			}
		}//OnIssue

		public long EstimateProgressTotalRequirement()
		{
			// Counts only controls, matching the loop in Process. It returns 0 when Controls is
			// null.
			return m_designerWrapper.Controls == null ? 0 : m_designerWrapper.Controls.Count;
		}//EstimateProgressTotalRequirement

		public int Process()
		{
			// Runs before the null check, so the root component is still tested, and may raise
			// issues, even when Controls is null and Process returns 0.
			TestDesigner();
			
						//{{ No controls at all
			if (m_designerWrapper.Controls == null) return 0;
			//}}

						//{{ Iterate controls
			ControlWrapperRules control;
			
			// Each control opens and closes its own set of recordsets inside TestControl.
			for (int i = 0; i < m_designerWrapper.Controls.Count; i++) 
			{
				control = m_designerWrapper.Controls[i];
				TestControl(control);
			}//for [i]
			//}}

			return 1;
		}//Process

		/// <summary>
		/// Doubles single quotes so that a value can be placed inside a quoted SQL literal.
		/// </summary>
		private static string QuoteSql(object value)
		{
			// Example: it's becomes it''s, so a quote inside the value cannot end the SQL literal
			// early.
			return Convert.ToString(value).Replace("'", "''");
		}//QuoteSql

		/// <summary>
		/// Tests the given control for any custom color issues.
		/// </summary>
		/// <param name="control">The control to test.</param>
		private void TestControl(ControlWrapperRules control)
		{
			IComponent comp;
			
			try {
				// If reading Component throws, the control is skipped with a trace message and no
				// issue.
				comp = control.Component;			
			}
			catch {
				Trace.Write("RuleColor.TestControl: Exiting, could not get component");
				return;
			}

			PropertyInfo[] properties = comp.GetType().GetProperties();

						//{{ initial search in table and open recordsets
			DAO.Recordset recExceptions = null;
			// Declared null so the finally block can close whichever recordsets opened before a
			// failure. Closing a null one throws, and that exception is swallowed there.
			DAO.Recordset recControlExceptions = null;
			DAO.Recordset recControlExceptionsF = null;
			DAO.Recordset recForeExceptions = null;
			DAO.Recordset recBackExceptions = null;

			try {
				try {				
					recExceptions		= SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "NonSysExceptions", DAO.RecordsetTypeEnum.dbOpenDynaset);
					// The four per-type tables are narrowed to rows whose VSVersion equals
					// Utils.GetVSVersion(). NonSysExceptions above is opened without a filter.
					recControlExceptions= SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM ExceptedControls WHERE VSVersion = '" + QuoteSql(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
					recControlExceptionsF = SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM ExceptedControlsFore WHERE VSVersion = '" + QuoteSql(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
					recForeExceptions	= SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM ForeExceptions WHERE VSVersion = '" + QuoteSql(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
					recBackExceptions	= SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM BackExceptions WHERE VSVersion = '" + QuoteSql(Utils.GetVSVersion()) + "'", DAO.RecordsetTypeEnum.dbOpenDynaset);
				}
				catch(Exception ex) {
					// Returning here still runs the finally block, which closes any recordsets
					// already opened. The control then gets no color checks.
					SharedGlobals.Utils.ExceptionMessage("Could not open a required table.", ex);
					return;
				}
				//}}

				foreach(PropertyInfo prop in properties) 
				{
					// The type is compared by its name string, so only properties declared exactly
					// as System.Drawing.Color pass. A Nullable<Color> property would not.
					if (control.HasThisPropertyAndBrowsable(prop.Name) && (prop.PropertyType.ToString() == "System.Drawing.Color")) 
					{
						
						// The unboxing cast is valid because the property type was checked just
						// above.
						Color color_value = (Color)prop.GetValue(comp, null);						
						// This looks up the property name in the Property column, as
						// TestDesigner does.
						string strFinderX = "Property = '" + prop.Name + "'";
						recExceptions.FindFirst(strFinderX);
						
						// A property listed in NonSysExceptions skips every later check for this
						// property, including the per-type ForeColor and BackColor checks.
						if (recExceptions.NoMatch)
						{
							string issue_text;

							// This finding is independent of the ForeColor and BackColor checks
							// below. One non-system ForeColor can therefore yield two issues, one
							// in each category.
							if (!color_value.IsSystemColor)
							{
								issue_text = "The <" + control.ComponentName +"> control has a non-system value for the <" + prop.Name + "> property";
							
								IssueEventArgs args = new IssueEventArgs(
									m_designerWrapper.ProjectName, 
									m_designerWrapper.ProjectItemName, 
									m_designerWrapper.ProjectItemPath, 
									issue_text, 
									S_CATEGORY, 
									ESeverity.Moderate,
									control.ComponentName							
									);
							
								OnIssue(args);
							}
							string strFinderC;
							if (m_bAnalyzeBackColor && (prop.Name == "BackColor")) 
							{
								// Type.ToString gives the full type name, such as
								// System.Windows.Forms.Button, which is matched against the
								// FullName column. A listed type skips the BackColor check,
								// because continue moves to the next property of the foreach.
								strFinderC = "FullName = '" + control.Component.GetType() + "'";							
								recControlExceptions.FindFirst(strFinderC);

								if (!recControlExceptions.NoMatch)
								{
									continue;	
								}
							}

							if (m_bAnalyzeForeColor && (prop.Name == "ForeColor")) 
							{
								// ExceptedControlsFore plays the same role for ForeColor that
								// ExceptedControls plays for BackColor.
								strFinderC = "FullName = '" + control.Component.GetType() + "'";							
								recControlExceptionsF.FindFirst(strFinderC);

								if (!recControlExceptionsF.NoMatch)
								{
									continue;	
								}
							}

							switch(prop.Name)
							{
								case "ForeColor":
									// Inside the switch, continue moves on to the next property of
									// the foreach rather than leaving the switch.
									if (!m_bAnalyzeForeColor || null == recForeExceptions) continue;		//continue

									bool _found = false;

									string strFinderF = "FullName = '"+ control.Component.GetType() + "'";			
									try {
										// MoveFirst can fail on an empty recordset. The empty
										// catch lets FindFirst run anyway and report NoMatch.
										recForeExceptions.MoveFirst();
									}
									catch { }

									recForeExceptions.FindFirst(strFinderF);
									
									if (!recForeExceptions.NoMatch)
									{
										// The ForeColor field must hold a boxed Int32 for this
										// cast. FromWin32 reads that integer as a Win32 color
										// value.
										Color foreExceptionColor = ColorTranslator.FromWin32((int)recForeExceptions.Fields["ForeColor"].Value);

												//{{ check if systemcolor matches to forecolors value
										if (foreExceptionColor.Name != color_value.Name)
										{
											// Colors are compared by Name. A system color named
											// ControlText and an ARGB color with the same
											// components have different names, so they count as
											// different.
											string sMessage = "The <" + control.ComponentName + "> control has a nonstandard value for the <" + prop.Name + "> property";
									
											IssueEventArgs args = new IssueEventArgs(
												m_designerWrapper.ProjectName, 
												m_designerWrapper.ProjectItemName, 
												m_designerWrapper.ProjectItemPath, 
												sMessage, 
												S_CATEGORY_FORECOLOR, 
												ESeverity.Moderate,
												control.ComponentName							
												);
									
											OnIssue(args);
										}
										//}}
										_found = true;
									} 
									// With no row for the control's type, only a value named
									// ControlText is accepted. For example, Color.Red, whose Name
									// is Red, is reported.
									if (!_found && ("ControlText" != color_value.Name)) 
									{
										string message = "The <" + control.ComponentName + "> control has a nonstandard value for the <" + prop.Name + "> property";
						
										IssueEventArgs args = new IssueEventArgs(
											m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											message, 
											S_CATEGORY_FORECOLOR, 
											ESeverity.Moderate,
											control.ComponentName							
										);
				
										OnIssue(args);
									}
									break;

								case "BackColor":
									// Mirrors the ForeColor case, using the BackExceptions
									// recordset and the BackColor field.
									if (!m_bAnalyzeBackColor || null == recBackExceptions) continue;		//continue

									bool __found = false;

									string strFinderB = "FullName = '"+ control.Component.GetType() + "'";			
									try {
										recBackExceptions.MoveFirst();
									}
									catch { }

									recBackExceptions.FindFirst(strFinderB);
									
									if (!recBackExceptions.NoMatch)
									{
										Color backExceptionColor = ColorTranslator.FromWin32((int)recBackExceptions.Fields["BackColor"].Value);

												//{{ match
										if (backExceptionColor.Name != color_value.Name)
										{
											string sMessage = "The <" + control.ComponentName + "> control has a nonstandard value for the <" + prop.Name + "> property";
												
											IssueEventArgs args = new IssueEventArgs(
												m_designerWrapper.ProjectName, 
												m_designerWrapper.ProjectItemName, 
												m_designerWrapper.ProjectItemPath, 
												sMessage, 
												S_CATEGORY_BACKCOLOR, 
												ESeverity.Moderate,
												control.ComponentName							
											);							
											OnIssue(args);
										}
										//}}
										__found = true;
									} 
									// Without a row for the type, only a value named Control is
									// accepted.
									if (!__found && ("Control" != color_value.Name)) 
									{
										string message = "The <" + control.ComponentName + "> control has a nonstandard value for the <" + prop.Name + "> property";
						
										IssueEventArgs args = new IssueEventArgs(
											m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											message, 
											S_CATEGORY_BACKCOLOR, 
											ESeverity.Moderate,
											control.ComponentName							
										);
				
										OnIssue(args);
									}
									break;
							}
						}
					}
				}
			}
			finally {
						//{{ clean-up
				try { recForeExceptions.Close(); } catch {}
				// Each Close has its own try, so a null or failing recordset does not stop the
				// others from closing.
				try { recBackExceptions.Close(); } catch {}
				try { recControlExceptions.Close(); } catch {}
				try { recControlExceptionsF.Close(); } catch {}
				try { recExceptions.Close(); } catch {}
				//}}
			}
		}//TestControl
	
		/// <summary>
		/// Tests designer itself for any color issues.
		/// </summary>
		private void TestDesigner()
		{
			bool bFound;
			IComponent comp;			

			try {
				// Any exception from reading RootComponent ends the designer check with a trace
				// message.
				comp = m_designerWrapper.DesignerHost.RootComponent;
			}
			catch {
				Trace.Write("RuleColor.TestDesigner: Exiting, could not get root component");
				return;
			}

			if (null == comp) return;
										

			Type t = comp.GetType();
			
			PropertyInfo[] properties = null;

			try {
				properties = t.GetProperties();
			}
			catch {
				Trace.Write("RuleColor.TestDesigner: Exiting, could not get properties");
				return;
			}

			if (null == properties) return;
			
			DAO.Recordset _recE1 = null;		//NonSysExceptions
			DAO.Recordset _recE5 = null;		//ForeExceptions or BackExceptions, opened per property

						//{{ initially, open NonSysExceptions
			try	{
				// Opened once for all root properties, whereas TestControl reopens it for each
				// control.
				_recE1 = SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "NonSysExceptions", DAO.RecordsetTypeEnum.dbOpenDynaset);
			}
			catch(Exception ex) {
				SharedGlobals.Utils.ExceptionMessage("Could not open the 'NonSysExceptions' table.", ex);
				return;
			}
			//}}
						//{{ Exit if no NonSysExceptions.
			if (null == _recE1) 
				return;
			//}}
			try { //For _recE1
				foreach(PropertyInfo prop in properties) 
				{
					string sType;

					try {
						// If PropertyType cannot be read, the empty type name fails the Color test
						// and the property is skipped.
						sType = prop.PropertyType.ToString();
					}
					catch{
						sType = "";
					}
									//{{ Continue to next prop IF current prop is not Drawing.Color
					if (sType != "System.Drawing.Color")
						continue;
									//}}

									//{{ Exit if couldn't getValue of component
					Color color_value;
				
					try {
						// A failure reading any Color property returns from the whole method,
						// leaving later properties unchecked. The finally block still closes the
						// recordsets.
						color_value = (Color) prop.GetValue(comp, null);						
					}
					catch { return; }					
									//}}

					string finderStr = "Property = '" + prop.Name +"'";

					// Searches by property name, as TestControl does.
					_recE1.FindFirst(finderStr);

					// Here the ForeColor and BackColor checks sit in the else branch, so they run
					// only when the value is a system color. A non-system value gets only the
					// non-system finding, unlike in TestControl.
					if (_recE1.NoMatch)
					{
						if (!color_value.IsSystemColor)
						{
							string message = "The <" + m_designerWrapper.ProjectItemName +"> designer has a non-system color value for the <" + prop.Name + "> property";
						
							// ControlName is empty because the finding concerns the designer, not
							// a control.
							IssueEventArgs args = new IssueEventArgs(
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								message, 
								S_CATEGORY, 
								ESeverity.Moderate,
								""							
								);
						
							OnIssue(args);

						} //if
						else
						{
							switch(prop.Name)
							{
								case "ForeColor":		//{{ Tests ForeColor value.							
									if (!m_bAnalyzeForeColor) continue;

									bFound = false;

													//{{ Open recordset for ForeExceptions
									try {
										// Opened in full with no VSVersion filter, so FindFirst
										// takes the first row for the type whatever its version.
										_recE5	= SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "ForeExceptions", DAO.RecordsetTypeEnum.dbOpenDynaset);
									}
									catch(Exception ex) {
										SharedGlobals.Utils.ExceptionMessage("Could not open the 'ForeExceptions' table.", ex);
										// Skips only this property; the remaining Color properties
										// are still checked.
										continue;
									}
													//}}
				
													//{{ Merge System Color against ForeColor exceptions
									string strFinderF = "FullName = '" + t.FullName + "'";
									// Matches the root type's FullName, the designed class's
									// namespace-qualified name, against the FullName column.
									_recE5.FindFirst(strFinderF);

									if (!_recE5.NoMatch)				//not to trap at end
									{
										Color foreExceptionColor = ColorTranslator.FromWin32((int)_recE5.Fields["ForeColor"].Value);

											//if color of designer forecolor differs from color of component forecolor exceptions, it is an issue
										if (color_value.Name != foreExceptionColor.Name)
										{
											string message = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <ForeColor> property";
						
											IssueEventArgs args = new IssueEventArgs(
												m_designerWrapper.ProjectName, 
												m_designerWrapper.ProjectItemName, 
												m_designerWrapper.ProjectItemPath, 
												message, 
												S_CATEGORY_FORECOLOR,
												ESeverity.Moderate,
												""							
												);
				
											OnIssue(args);
										}
										bFound = true;
									}

									// Closed here because _recE5 is assigned a new recordset for
									// the next ForeColor or BackColor property.
									_recE5.Close();
													//}}
				
									if (bFound || ("ControlText" == color_value.Name) )	continue;

									// Reached only when no row matched and the value is not named
									// ControlText.
									string _message = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <ForeColor> property";
						
									IssueEventArgs _args = new IssueEventArgs(
										m_designerWrapper.ProjectName, 
										m_designerWrapper.ProjectItemName, 
										m_designerWrapper.ProjectItemPath, 
										_message, 
										S_CATEGORY_FORECOLOR,
										ESeverity.Moderate,
										""							
										);
				
									OnIssue(_args);
									break;
				
								case "BackColor":		//{{ Tests BackColor value
									if (!m_bAnalyzeBackColor) continue;

									bFound = false;

													//{{ Opens recordset for backexceptions
									try {
										// As with ForeExceptions, the whole table is opened
										// without a VSVersion filter.
										_recE5	= SharedGlobals.DAOWrapper.OpenRecordset(Globals.dbTeam, "BackExceptions", DAO.RecordsetTypeEnum.dbOpenDynaset);
									}
									catch(Exception ex) {
										SharedGlobals.Utils.ExceptionMessage("Could not open the 'BackExceptions' table.", ex);
										continue;
									}
													//}}

													//{{ Merge default backcolor against backgcolor exceptions
									string strFinderB = "FullName = '" + t.FullName + "'";
									_recE5.FindFirst(strFinderB);

									if (!_recE5.NoMatch)					//not to trap at end
									{
										Color backExceptionColor = ColorTranslator.FromWin32((int)_recE5.Fields["BackColor"].Value);

										if (color_value.Name != backExceptionColor.Name)
										{
											string message = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <BackColor> property";
						
											IssueEventArgs args = new IssueEventArgs(
												m_designerWrapper.ProjectName, 
												m_designerWrapper.ProjectItemName, 
												m_designerWrapper.ProjectItemPath, 
												message, 
												S_CATEGORY_BACKCOLOR,
												ESeverity.Moderate,
												""							
											);
				
											OnIssue(args);
										}
										bFound = true;
									} 

									_recE5.Close();
													//}}
									if (!bFound && ("Control" != color_value.Name)) 
									{
										string message = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <BackColor> property";
						
										IssueEventArgs args = new IssueEventArgs(
											m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											message, 
											S_CATEGORY_BACKCOLOR,
											ESeverity.Moderate,
											""							
											);
				
										OnIssue(args);
									}
									break;						//}}
							}
						}
					}
				}
			}//for [_recE1]
			finally {
				try {
					if (null != _recE1)
						_recE1.Close();
				}
				catch{}
				
				try {
					// _recE5 may already be closed after its last lookup. The empty catch absorbs
					// any error from closing it again.
					if (null != _recE5)
						_recE5.Close();
				}
				catch{}				
			}		
		}//TestDesigner

		/// <summary>
		/// Handler for the Issue event.
		/// </summary>
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);
	}
}
