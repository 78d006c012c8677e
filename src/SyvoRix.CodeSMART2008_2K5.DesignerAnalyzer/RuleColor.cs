using System;
using System.Reflection;
using System.ComponentModel;
using System.ComponentModel.Design;
using DAO;
using System.Drawing;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	/// <summary>
	/// Reports Color properties that are not system colors or not the expected default, on the
	/// designer root and then on each control, using exceptions from the team database.
	/// </summary>
	internal class RuleColor :IRule
	{
		#region Private Variables
		
		private const string S_CATEGORY = "Properties that represent colors and appear to be set to non-system color values";
		private const string S_CATEGORY_FORECOLOR = "ForeColor properties with nonstandard value";
		private const string S_CATEGORY_BACKCOLOR = "BackColor properties with nonstandard value";

		private DesignerWrapper m_designerWrapper;
		private bool m_bAnalyzeForeColor;
		private bool m_bAnalyzeBackColor;
		#endregion


		#region Public Types
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);
		#endregion

		#region Public events
		public event IssueEventHandler Issue;

		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (Issue != null)
			{
				Issue(this, e);
			}
		}

		#endregion

		#region Construction
		public RuleColor(DesignerWrapper designerWrapper)
		{       
			m_designerWrapper = designerWrapper;
			// The flags are copied at construction, so later changes to Options do not reach a
			// rule already created.
			m_bAnalyzeBackColor = Options._OtherBackColor;
			m_bAnalyzeForeColor = Options._OtherForeColor;
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Estimate total amount of work to do
		/// </summary>
		/// <returns></returns>
		public long EstimateProgressTotalRequirement()
		{
			return m_designerWrapper.Controls.Count;
		}

		/// <summary>
		/// Run the analysis and return 0 on fail and 1 on success. 
		/// </summary>
		/// <returns></returns>
		public int Process()
		{         
			// first let's test the designer
			TestDesigner();

			// if we got no controls then we are done
			if (m_designerWrapper.Controls == null)
			{
				return 0;
			}
			
			// for each control test
			for(int i = 0; i < m_designerWrapper.Controls.Count; i++)
			{
				ControlWrapperRules wrappedControl = m_designerWrapper.Controls[i];
				TestControl(wrappedControl);
			}

			return 1;
		}
		#endregion

		#region Private helper methods
		
		private void TestControl(ControlWrapperRules control)
		{
			// try to get the underlying Component
			IComponent component;
			try
			{
				component = control.Component;
			}
			catch
			{
				return;
			}
			
			// get its type and properties 
			Type controlType = component.GetType();
			// Properties are read through reflection on the concrete runtime type, so every public
			// property is seen, not only designer-visible ones.
			PropertyInfo[] controlProperties = controlType.GetProperties();

			Recordset recExceptions  = null;
			Recordset recForeConExceptions = null;
			Recordset recForeColorExceptions = null;
			Recordset recForeExceptions = null;
			Recordset recBackColorExceptions = null;

			try
			{
				// try to fetch exceptions from database
				try
				{
					// The five recordsets are opened again for every control; all are closed in
					// the finally block, whose empty catches skip the ones that were never opened.
					recExceptions = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"NonSysExceptions", RecordsetTypeEnum.dbOpenDynaset);
					// query version specific exceptions tables 
					recForeConExceptions = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"SELECT * FROM ExceptedControls WHERE VSVersion = '" + EscapeSql(Utils.GetVSVersion()) +"'", RecordsetTypeEnum.dbOpenDynaset);
					recForeColorExceptions = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"SELECT * FROM ExceptedControlsFore WHERE VSVersion = '" + EscapeSql(Utils.GetVSVersion()) +"'", RecordsetTypeEnum.dbOpenDynaset);
					recForeExceptions = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"SELECT * FROM ForeExceptions WHERE VSVersion = '" + EscapeSql(Utils.GetVSVersion()) +"'", RecordsetTypeEnum.dbOpenDynaset);
					recBackColorExceptions = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"SELECT * FROM BackExceptions WHERE VSVersion = '" + EscapeSql(Utils.GetVSVersion()) +"'", RecordsetTypeEnum.dbOpenDynaset);
				}
				catch(Exception ex)
				{
					SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Could not open a required table.", ex);
					return;
				}

				// foreach control's property
				foreach(PropertyInfo controlProperty in controlProperties)
				{
					// only browsable properties of type Color are tested
					if (control.HasThisPropertyAndBrowsable(controlProperty.Name) 
						&& controlProperty.PropertyType.ToString().Equals("System.Drawing.Color"))
					{                                     
						// value of this property
						Color value = (Color)controlProperty.GetValue(component, null);       

						// if there is the property in exceptions table, that is true 
						string sFindExp = "Property = '" + EscapeSql(controlProperty.Name) + "'";
						recExceptions.FindFirst(sFindExp);

						// if there is NOT the value in exceptions table, that is true 
						if (recExceptions.NoMatch)
						{
							// The non-system report is made regardless of the ForeColor and
							// BackColor options.
							if (!value.IsSystemColor)
							{
								string issueText  = "The <" + control.ComponentName + "> control has a non-system value for the <" +
									controlProperty.Name +  "> property"; 
								IssueEventArgs issue = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, issueText, S_CATEGORY, ESeverity.Moderate, control.ComponentName);
								OnIssue(issue);
							}
							
							// BackColor test
							if (m_bAnalyzeBackColor && controlProperty.Name == "BackColor")
							{
								// EscapeSql receives a Type, so the match uses Type.ToString(),
								// which is the full type name.
								string sFindCon = "FullName = '" + EscapeSql(control.Component.GetType()) + "'";
								recForeConExceptions.FindFirst(sFindCon);
								// if there is NOT the value in exceptions table, that is true
								if (recForeConExceptions.NoMatch)
								{
									// we have unique control, test it
								}
									// we have system control
								else 	
								{
									// A type listed in ExceptedControls skips the rest of the
									// BackColor checks for this control, but the non-system report
									// above has already been made.
									continue;
								}
							}

							// ForeColor test
							if (m_bAnalyzeForeColor && controlProperty.Name == "ForeColor")
							{
								string sFindCon = "FullName = '" + EscapeSql(control.Component.GetType()) + "'";
								recForeColorExceptions.FindFirst(sFindCon);
								// if there is NOT the value in exceptions table, that is true
								if (recForeColorExceptions.NoMatch)
								{
									// we have unique control, test it
								}
								else // if there is something in the value 
								{
									continue;
								}
							}
						
							// ForeColor
							// we have to test ForeColor for  system control 
							if (controlProperty.Name == "ForeColor")
							{
								if (!m_bAnalyzeForeColor)
								{
									// ForeColor analyzing is off
								}
								else if (recForeExceptions == null)
								{
									// there is no exceptions table to test
								}
								else 
								{
									bool bTest = false;
									string sFindCon = "FullName = '" + EscapeSql(control.Component.GetType()) + "'";
									try
									{
										// Moves back to the first row before searching, since
										// FindFirst leaves the cursor wherever the last search
										// stopped; failure on an empty set is ignored.
										recForeExceptions.MoveFirst();
									}
									catch{}
									recForeExceptions.FindFirst(sFindCon);
									// if there is the full name in table

									if (!recForeExceptions.NoMatch)  
									{
										// The stored value is a Win32 COLORREF; FromWin32 turns it
										// into a Color, and only the names are compared, so a
										// known colour name and a matching ARGB value count as
										// different.
										int ncolor = (int)recForeExceptions.Fields["ForeColor"].Value;
										Color c = ColorTranslator.FromWin32(ncolor);

										if (!c.Name.Equals( value.Name))
										{
											string issueText   = "The <" + control.ComponentName + "> control has a nonstandard value for the <" +
												controlProperty.Name + "> property";
											IssueEventArgs issue = new IssueEventArgs
												(m_designerWrapper.ProjectName, 
												m_designerWrapper.ProjectItemName, 
												m_designerWrapper.ProjectItemPath, 
												issueText, 
												S_CATEGORY_FORECOLOR ,
												ESeverity.Moderate, 
												control.ComponentName);											
											OnIssue(issue);
										}

										bTest = true;
									} // if there is the full name in table

									// A type with no table entry is expected to use the default
									// ControlText.
									if (!bTest && (value.Name != "ControlText"))
									{
										// this should be a default Text Color
										   
										string issueText  = "The <" + control.ComponentName + "> control has a nonstandard value for the <" +
											controlProperty.Name + "> property"; 

										IssueEventArgs issue = new IssueEventArgs
											(m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											issueText, 
											S_CATEGORY_FORECOLOR ,
											ESeverity.Moderate, 
											control.ComponentName);											
										OnIssue(issue);						
									}
								}
							}
							//  BackColor - system control
							if (controlProperty.Name == "BackColor")
							{
								if (!m_bAnalyzeBackColor)
								{
									// BackColor analyzing is off
								}
									// we have exceptions opened
								else if (recBackColorExceptions == null)
								{
									// there is no exceptions table to test
								}
								else //we have to compare the control's name with values in DB
								{
									//we need to know if BackColor - exception occured
									bool bTest = false;
									string sFindCon = "FullName = '" + EscapeSql(control.Component.GetType()) + "'";
									try
									{
										recBackColorExceptions.MoveFirst();
									}
									catch{}
									recBackColorExceptions.FindFirst(sFindCon);
									//if there is the full name in table
									if (!recBackColorExceptions.NoMatch)
									{
										int ncolor = (int)recBackColorExceptions.Fields["BackColor"].Value;
										Color c = ColorTranslator.FromWin32(ncolor);

										if (!c.Name.Equals( value.Name))
										{
											string issueText  = "The <" + control.ComponentName + "> control has a nonstandard value for the <" +
												controlProperty.Name + "> property"; 

											IssueEventArgs issue = new IssueEventArgs
												(m_designerWrapper.ProjectName, 
												m_designerWrapper.ProjectItemName, 
												m_designerWrapper.ProjectItemPath, 
												issueText, 
												S_CATEGORY_BACKCOLOR ,
												ESeverity.Moderate, 
												control.ComponentName);											
											OnIssue(issue);						
										}
										bTest = true;
									} //if there is the full name in table

									// A type with no table entry is expected to use the default
									// Control background.
									if (!bTest && (value.Name != "Control"))
									{
										// this should be a default BackColor 
										string issueText  =  "The <" + control.ComponentName + "> control has a nonstandard value for the <" +
											controlProperty.Name + "> property"; 

										IssueEventArgs issue = new IssueEventArgs
											(m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											issueText, 
											S_CATEGORY_BACKCOLOR,
											ESeverity.Moderate, 
											control.ComponentName);											
										OnIssue(issue);												
									}	
								}
							}
						}

					}// Browsable =True
				}
			}
			finally
			{
				try
				{
					recForeColorExceptions.Close();
				}
				catch{}
				try
				{
					recBackColorExceptions.Close();
				}
				catch{}
				try
				{
					recForeConExceptions.Close();
				}
				catch{}
				try
				{
					recForeExceptions.Close();
				}
				catch{}
				try
				{
					recExceptions.Close();
				}
				catch{}
			}
		}


		private void TestDesigner()
		{
			IComponent root = null;

			// test for null
			try
			{
				// Any failure reaching the root component ends the designer check quietly, and the
				// control checks still run.
				root = m_designerWrapper.DesignerHost.RootComponent;	
			}
			catch
			{
				return;
			}
			if (root == null)
			{
				return;
			}
			Type designerType = root.GetType();
			PropertyInfo[] designerProperties = null;
			try
			{
				designerProperties = designerType.GetProperties();
			}
			catch
			{
				return;
			}
			if (designerProperties == null)
			{
				return;
			}
			Recordset recExceptions = null;
			Recordset recExcForeBack = null;
			try
			{
				recExceptions = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"NonSysExceptions", RecordsetTypeEnum.dbOpenDynaset);
			}
			catch(Exception ex)
			{
				SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Could not open the 'NonSysExceptions' table.", ex);
				return;
			}
			if (recExceptions == null)
			{
				return;
			}
		
			try
			{
				foreach(PropertyInfo  designerProperty in designerProperties)
				{
					string sPT = "";
					try
					{
						sPT = designerProperty.PropertyType.ToString() ;
					}
					catch
					{}
					// Compares by type name rather than type identity, matching the check made for
					// child controls.
					if (sPT.Equals("System.Drawing.Color"))
					{
						
						Color value;
						try
						{
							value = (Color) designerProperty.GetValue(root, null);
						}
						catch
						{
							// A getter that throws stops the whole property loop, not just this
							// property.
							break;
						}

						//if the value is in exceptions table
						string sqlFind = "Property = '" + EscapeSql(designerProperty.Name) + "'";
						recExceptions.FindFirst(sqlFind);

						//if there is NOT the value in exceptions table
						if (recExceptions.NoMatch )
						{
							// On the root, the ForeColor and BackColor default checks run only for
							// system colours; a non-system value gives only the non-system report.
							if (!value.IsSystemColor)
							{
								string issueText  = "The <" + m_designerWrapper.ProjectItemName + "> designer has a non-system color value for the <" +
									designerProperty.Name  + "> property";
								IssueEventArgs issue = new IssueEventArgs
									(m_designerWrapper.ProjectName, 
									m_designerWrapper.ProjectItemName, 
									m_designerWrapper.ProjectItemPath, 
									issueText, 
									S_CATEGORY ,
									ESeverity.Moderate, 
									"");											
								OnIssue(issue);																				
							}
							else
							{
							if (designerProperty.Name == "ForeColor")
							{
								// test to see if this is on exceptions list
								if (!m_bAnalyzeForeColor)
								{
									continue;
								}
								//var to see if control found in table
								bool bTest = false;
								try
								{
									// The table is opened again for each ForeColor property, and
									// closed right after the search so a later open does not leak
									// the earlier one.
									recExcForeBack = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"ForeExceptions", RecordsetTypeEnum.dbOpenDynaset);
								}
								catch(Exception ex)
								{
									SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Could not open the 'ForeExceptions' table.", ex);
									continue;
								}
								// Here the key is FullName, while the control checks use
								// Type.ToString(); for generic types the two strings differ.
								string sSql = "FullName = '" + EscapeSql(root.GetType().FullName) + "'";
								recExcForeBack.FindFirst(sSql);
								if (!recExcForeBack.NoMatch)
								{
									int ncolor = (int)recExcForeBack.Fields["ForeColor"].Value;
									Color c = ColorTranslator.FromWin32(ncolor);
									if (!c.Name.Equals(value.Name))
									{
										string issueText  = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <ForeColor> property";
										IssueEventArgs issue = new IssueEventArgs
											(m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											issueText, 
											S_CATEGORY_FORECOLOR ,
											ESeverity.Moderate, 
											"");											
										OnIssue(issue);																				
									}
									bTest = true;
								}
								recExcForeBack.Close();
								if (!bTest && (value.Name != "ControlText"))
								{
									// this should be a default Text Color
									string issueText  = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <ForeColor> property";
									IssueEventArgs issue = new IssueEventArgs
										(m_designerWrapper.ProjectName, 
										m_designerWrapper.ProjectItemName, 
										m_designerWrapper.ProjectItemPath, 
										issueText, 
										S_CATEGORY_FORECOLOR ,
										ESeverity.Moderate, 
										"");											
									OnIssue(issue);																																																					
								}
								continue;
							}
							if (designerProperty.Name == "BackColor")
							{
								// test to for exceptions on list
								if (!m_bAnalyzeBackColor)
								{
									continue;
								}
								// var to see if control found in table
								bool bTest = false;
								try
								{
									recExcForeBack = SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam,"BackExceptions", RecordsetTypeEnum.dbOpenDynaset);
								}
								catch (Exception ex)
								{
									SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Could not open the 'BackExceptions' table.", ex);
									continue;
								}

								string sqlFindBack = "FullName = '" + EscapeSql(root.GetType().FullName) + "'";
								recExcForeBack.FindFirst(sqlFindBack);
								if (!recExcForeBack.NoMatch )
								{
									Color bColor = ColorTranslator.FromWin32((int)recExcForeBack.Fields["BackColor"].Value);
									if (!bColor.Name.Equals(value.Name))
									{
										string issueText  = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <BackColor> property";
										IssueEventArgs issue = new IssueEventArgs
											(m_designerWrapper.ProjectName, 
											m_designerWrapper.ProjectItemName, 
											m_designerWrapper.ProjectItemPath, 
											issueText, 
											S_CATEGORY_BACKCOLOR ,
											ESeverity.Moderate, 
											"");											
										OnIssue(issue);													
									}
									bTest = true;
								}
								recExcForeBack.Close();
								if (!bTest && (value.Name != "Control"))
								{
									// this should be a default BackColor
									string issueText  = "The <" + m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the <BackColor> property";
									IssueEventArgs issue = new IssueEventArgs
										(m_designerWrapper.ProjectName, 
										m_designerWrapper.ProjectItemName, 
										m_designerWrapper.ProjectItemPath, 
										issueText, 
										S_CATEGORY_BACKCOLOR ,
										ESeverity.Moderate, 
										"");											
									OnIssue(issue);																								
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
					// Covers the case where a Fore or Back lookup threw between opening and its
					// own Close; calling Close twice is kept within the try.
					if (recExcForeBack != null)
					{
						recExcForeBack.Close();
					}
				}
				catch
				{
				}
				try
				{
					if (recExceptions != null)
					{
						recExceptions.Close();
					}
				}
				catch
				{
				}

			}

		}

		/// <summary>
		/// Quotes a value for use inside a single-quoted SQL literal.
		/// </summary>
		private static string EscapeSql(object value)
		{
			// Doubling single quotes keeps a value inside the quoted literal used in DAO queries
			// and FindFirst criteria; null becomes an empty string.
			return Convert.ToString(value).Replace("'", "''");
		}

		#endregion
	}
}
