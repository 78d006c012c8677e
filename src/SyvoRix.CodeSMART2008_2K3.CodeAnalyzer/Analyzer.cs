/*
 * Walks a solution, project, document or single method through the EnvDTE code model and reports
 * findings only by raising four events. Each public Analyze or Refresh entry point sizes a status
 * bar, then descends through ProcessProject, ProcessProjectItems and ProcessProjectItem to
 * ProcessCodeElements, which dispatches each element by kind to type, enum, interface, property,
 * field, event or function checks. Each class, struct or module gets a TypeInfo whose Members list
 * carries usage flags; unused private members of an enclosing type are copied into nested types,
 * and usage found there is pushed back before dead-code problems are raised. Utils.Language and
 * Grammar are shared state set per document or method before any parsing, and m_bOperationStopped,
 * set in ProcessFunction, makes the traversal unwind. Init must run first so Grammar has its
 * grammar object.
 */
using System;
using System.Windows.Forms;
using System.Collections;

using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	/// <summary>
	/// Handles project analysis.
	/// </summary>
	class Analyzer
	{
		//--- events declaration and their exchange classes
		public delegate void ImplementorFoundDelegate(object sender, ImplementorFoundEventArgs e);
		/// <summary>
		/// Raised for each member flagged IsImplementor, after a type's children have been
		/// processed and usage flags are final.
		/// </summary>
		public event ImplementorFoundDelegate ImplementorFound;
		/// <summary>
		/// Each raiser checks the delegate for null, so raising with no subscribers does nothing.
		/// </summary>
		protected virtual void OnImplementorFound(ImplementorFoundEventArgs e)
		{
			if (ImplementorFound != null)
				ImplementorFound(this, e);
		}

		public delegate void InheritanceFoundDelegate(object sender, InheritanceFoundEventArgs e);
		/// <summary>
		/// Raised once per base type and once per implemented interface of every processed class,
		/// struct or module.
		/// </summary>
		public event InheritanceFoundDelegate InheritanceFound;
		protected virtual void OnInheritanceFound(InheritanceFoundEventArgs e)
		{
			if (InheritanceFound != null)
				InheritanceFound(this, e);
		}

		public delegate void PossibleProblemFoundDelegate(object sender, PossibleProblemFoundEventArgs e);
		/// <summary>
		/// Carries dead-code findings and the possible problems collected by method engines, kept
		/// apart from definite problems.
		/// </summary>
		public event PossibleProblemFoundDelegate PossibleProblemFound;
		protected virtual void OnPossibleProblemFound(PossibleProblemFoundEventArgs e)
		{
			if (PossibleProblemFound != null)
				PossibleProblemFound(this, e);
		}

		public delegate void ProblemFoundDelegate(object sender, ProblemFoundEventArgs e);
		/// <summary>
		/// Carries definite violations from type, enum, interface, field, event, method and
		/// local-constant checks.
		/// </summary>
		public event ProblemFoundDelegate ProblemFound;
		protected virtual void OnProblemFound(ProblemFoundEventArgs e)
		{
			if (ProblemFound != null)
				ProblemFound(this, e);
		}

		//--- end of <events declaration and their exchange classes.>

		const string S_PROCESSING = "Processing, please wait or press <Ctrl+C> to cancel; current item: ";

	    /// <summary>
	    /// Created anew by InitStatusBar and nulled by ShutdownStatusBar; IncrementStatusBar does
	    /// nothing while it is null.
	    /// </summary>
	    private SolvaRen.CEnvStatusBar m_statusBar;
        /// <summary>
        /// Set only in ProcessFunction when a stop is requested and cleared only in Init, so it
        /// stays set across entry points until Init runs again.
        /// </summary>
        private bool m_bOperationStopped;

		/// <summary>
		/// Builds a fresh status bar on each call; the solution-level entry points call it twice,
		/// first with 0 while estimating and then with the real total.
		/// </summary>
		private void InitStatusBar( int Max, string Label )
		{
			m_statusBar = new SolvaRen.CEnvStatusBar();
			m_statusBar.Init( ref Utils.DteMain, ref Max, ref Label );
		}

		/// <summary>
		/// ProcessProjectItem always passes 1, matching the one unit per item counted by
		/// EstimateProjectItems.
		/// </summary>
		private void IncrementStatusBar( int Step, string Label )
		{
			if( m_statusBar != null )
				m_statusBar.Increment( ref Step, ref Label );
		}

		/// <summary>
		/// Nulling after Clear turns later increments into no-ops.
		/// </summary>
		private void ShutdownStatusBar()
		{
			if( m_statusBar != null )
			{
				m_statusBar.Clear();
				m_statusBar = null;
			}
		}

		#region Management Members

		/// <summary>
		/// Hands the grammar object to Grammar and clears the stop flag; call before any analysis.
		/// </summary>
		public void Init( MeldeZa.CGrammar _grammar )
		{
			Grammar.Init(_grammar);
			m_bOperationStopped = false;
		}

		public void Shutdown()
		{}

		#endregion

		#region Execution Members

		/// <summary>
		/// Two passes over the projects: the first sums EstimateProject to size the bar, the second
		/// processes each project and breaks after the one during which a stop was requested.
		/// Example: projects estimated at 12 and 30 items give a bar maximum of 42.
		/// </summary>
		public void AnalyzeSolution()
		{
			InitStatusBar( 0, "Estimating..." );
			int Max = 0;
			foreach( EnvDTE.Project prjX in Utils.DteMain.Solution.Projects )
			{
				Max += EstimateProject(prjX);
			}

			InitStatusBar( Max, "Start analysis" );
			foreach( EnvDTE.Project prjX in Utils.DteMain.Solution.Projects )
			{
				ProcessProject( prjX );

                if (m_bOperationStopped)
                    break;
			}
			ShutdownStatusBar();
		}

		/// <summary>
		/// The target is the active document's containing project; when there is no active document
		/// the exception is swallowed and the first of ActiveSolutionProjects is used instead.
		/// </summary>
		public void AnalyzeProject()
		{
			EnvDTE.Project prjX = null;
			try
			{
				prjX = Utils.DteMain.ActiveDocument.ProjectItem.ContainingProject;
			}
			catch
			{}

			if( prjX == null )
			{
				// ActiveSolutionProjects is returned as object and holds an array of projects,
				// hence the cast.
				object[] prjs = (object[])Utils.DteMain.ActiveSolutionProjects;
				if( prjs.Length > 0 )
					prjX = ((EnvDTE.Project)prjs.GetValue(0));
			}

			// No separate estimating pass here: the bar is sized and processing starts at once. A
			// null project estimates to 0 and ProcessProject then does nothing.
			InitStatusBar( EstimateProject(prjX), "Estimating..." );
			ProcessProject( prjX );
			ShutdownStatusBar();
		}

		public void AnalyzeDocument()
		{
			EnvDTE.ProjectItem piX = Utils.DteMain.ActiveDocument.ProjectItem;
			// The maximum is 1 because ProcessProjectItem increments exactly once for the item.
			InitStatusBar( 1, "Processing " + piX.Name + "..." );
			ProcessProjectItem( piX );
			ShutdownStatusBar();
		}

		/// <summary>
		/// Only VB and C# methods are handled; for any other language the method returns without
		/// creating a status bar.
		/// </summary>
		public void AnalyzeMethod()
		{
			EnvDTE.CodeElement ceX = DataUtils.GetCurrentMethod();
			if( ceX == null )
				return;

			Utils.Language = ceX.Language;
			if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB || Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
			{
				InitStatusBar( 1, "Processing " + ceX.Name + "..." );
                Grammar.SetGrammarFile(Utils.Language);

				// For a property accessor the function's parent is the property, so the declaring
				// type is one level further up. Example: the getter of property Count in class
				// List has parent CodeProperty Count, whose parent is class List.
				EnvDTE.CodeElement ceParent = null;
				EnvDTE.CodeFunction cf = ceX as EnvDTE.CodeFunction;
				EnvDTE.CodeProperty cp = cf.Parent as EnvDTE.CodeProperty;
				if( cp != null )
					ceParent = (EnvDTE.CodeElement) cp.Parent;
				else
					ceParent = (EnvDTE.CodeElement) cf.Parent;

                // The TypeInfo is initialized so its member lists exist before ProcessFunction
                // records usage in them.
                TypeInfo ti = new TypeInfo(ceParent);
				ti.Initialize();
				
				ProcessFunction( ceX, ti );
				ti = null;
				ShutdownStatusBar();
			}
		}

		/// <summary>
		/// Same two passes as AnalyzeSolution; this loop does not test the stop flag itself, but
		/// ProcessProject returns at once once it is set.
		/// </summary>
		public void RefreshSolution()
		{
			InitStatusBar( 0, "Estimating..." );
			int Max = 0;
			foreach( EnvDTE.Project prjX in Utils.DteMain.Solution.Projects )
			{
				Max += EstimateProject(prjX);
			}

			InitStatusBar( Max, "Start analysis" );
			foreach( EnvDTE.Project prjX in Utils.DteMain.Solution.Projects )
				ProcessProject( prjX );

			ShutdownStatusBar();
		}

		public void RefreshProject()
		{
			// The project comes from DataUtils refresh data rather than from the active document.
			EnvDTE.Project prjX = DataUtils.GetRefreshData_Project();

			InitStatusBar( EstimateProject(prjX), "Estimating..." );
			ProcessProject( prjX );
			ShutdownStatusBar();
		}

		public void RefreshDocument()
		{
			EnvDTE.ProjectItem piX = DataUtils.GetRefreshData_ProjectItem();
			InitStatusBar( 1, "Processing " + piX.Name + "..." );
			ProcessProjectItem( piX );
			ShutdownStatusBar();
		}

		public void RefreshMethod()
		{
			// Element and language come from the stored refresh data instead of the caret
			// position.
			EnvDTE.CodeElement ceX = DataUtils.GetRefreshData_Member();
			InitStatusBar( 1, "Processing " + ceX.Name + "..." );
			Utils.Language = ceX.Language;
			// As in AnalyzeMethod, the grammar of the element's language and the declaring type's
			// members are set up before the method is processed.
			if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB || Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
				Grammar.SetGrammarFile(Utils.Language);
			// ti stays null when the element is not a CodeFunction, and ProcessFunction then runs
			// with no containing type.
			TypeInfo ti = null;
			EnvDTE.CodeFunction cf = ceX as EnvDTE.CodeFunction;
			if( cf != null )
			{
				EnvDTE.CodeProperty cp = cf.Parent as EnvDTE.CodeProperty;
				ti = new TypeInfo( (EnvDTE.CodeElement) (cp != null ? cp.Parent : cf.Parent) );
				ti.Initialize();
			}
			ProcessFunction( ceX, ti );
			ShutdownStatusBar();
		}

		#endregion

		#region Private members

		/// <summary>
		/// Also reused for sub-projects found inside project item collections.
		/// </summary>
		private void ProcessProject( EnvDTE.Project prjX )
		{
            if (m_bOperationStopped)
                return;

			if( CanProcessProject(prjX) )
				ProcessProjectItems( prjX.ProjectItems );
		}

		/// <summary>
		/// Accepts only projects whose code model reports VB or C#; a null project or one whose
		/// CodeModel access throws gives false.
		/// </summary>
		private bool CanProcessProject( EnvDTE.Project prjX )
		{
			if( prjX == null )
				return false;

			EnvDTE.CodeModel cmX = null;
			try
			{
				cmX = prjX.CodeModel;
			}
			catch
			{}

			if( cmX != null )
			{
				// Both comparisons compare string content, so either form accepts the language
				// constant.
				if( cmX.Language.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB) ) return true;
				if( cmX.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp ) return true;
			}

			return false;
		}

		private void ProcessProjectItems( EnvDTE.ProjectItems piXs )
		{
            if (m_bOperationStopped)
                return;

			foreach( EnvDTE.ProjectItem piX in piXs )
			{
				// An item holding a sub-project is processed as a whole project, not as a file.
				if( piX.SubProject != null )
				{
					ProcessProject( piX.SubProject );
                    if (m_bOperationStopped)
                        break;
				}
				else if( piX.Collection.Equals(piXs) )
				{
					// Items reaching here belong directly to this collection; their children, such
					// as folder contents or files nested under a file, are walked before the item
					// itself.
					if( piX.ProjectItems != null )
					{
						try
						{
							// Skips the project's own "My Project" folder in VB and "Properties"
							// folder in C#, only when it is a physical folder directly under the
							// project; any exception here falls through and the folder is walked.
							if( piX.Kind == EnvDTE.Constants.vsProjectItemKindPhysicalFolder )
							{
								// For a folder nested in another folder the parent is not a
								// Project, so this cast throws and the catch lets the folder be
								// walked normally.
								EnvDTE.Project prj = (EnvDTE.Project)piX.Collection.Parent;
								if( prj.Equals(piX.ContainingProject) )
								{
									if(piX.ContainingProject.CodeModel.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
										&& piX.Name.Equals("My Project") ) continue;

									if(piX.ContainingProject.CodeModel.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
										&& piX.Name.Equals("Properties") ) continue;
								}
							}
						}
						catch
						{}

						ProcessProjectItems( piX.ProjectItems );
                        if (m_bOperationStopped)
                            break;
					}

					// Folders and files alike go through ProcessProjectItem so the bar advances
					// once per item.
					ProcessProjectItem( piX );
                    if (m_bOperationStopped)
                        break;
				}
			}
		}

		private void ProcessProjectItem( EnvDTE.ProjectItem piX )
		{
			try
			{
				// The bar advances before the filter below, so skipped items still count toward
				// the estimated total.
				IncrementStatusBar( 1, S_PROCESSING 
					+ piX.ContainingProject.Name + "." + piX.Name + "..." );

				if( !CanProcessProjectItem(piX) )
					return;

				// Language is set per item because a solution can mix VB and C# projects.
				Utils.Language = Utils.GetProjectItemLanguage(piX);
				
				if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB 
					|| Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
				{
					OldVBMethodsEngine omwParser = new OldVBMethodsEngine();
					// The imports string is published through Utils while this document's elements
					// are processed and cleared afterwards.
					Utils.MsVBImportsString = omwParser.GetMsVBImportsString( piX );
					omwParser = null;

					// Grammar must be switched to the item's language before any element is
					// parsed.
					Grammar.SetGrammarFile( Utils.Language );
					// Top-level elements have no containing type, hence null.
					ProcessCodeElements( piX.FileCodeModel.CodeElements, null );
					Utils.MsVBImportsString = null;
				}
			}
			catch( System.Exception ex )
			{
				// A failure in one document is reported with its first file name and the walk
				// continues with the next item.
				SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage( "Exception while processing document: " 
					+ piX.get_FileNames(1), ex );
			}
		}

		/// <summary>
		/// Rejects items without a code model, or whose code model access throws, and designer
		/// files named like X.designer.ext.
		/// </summary>
		private bool CanProcessProjectItem( EnvDTE.ProjectItem piX )
		{
			try
			{
				if( piX.FileCodeModel == null )
					return false;
			}
			catch
			{
				return false;
			}

			string pureName;
			string secondName;
			try
			{
				// Example: "Form1.Designer.vb" gives pureName "vb" and secondName
				// "Form1.Designer", then "Form1"; the case-insensitive compare with
				// "Form1.designer.vb" is 0, so the item is rejected. For "Form1.vb" the second
				// LastIndexOf returns -1, Substring throws, and the item is accepted.
				pureName = piX.Name.Substring( piX.Name.LastIndexOf(".") + 1 );
				secondName = piX.Name.Substring( 0, piX.Name.LastIndexOf(".") );
				secondName = secondName.Substring( 0, secondName.LastIndexOf(".") );

				int i = string.Compare( piX.Name, secondName + ".designer." + pureName, true );
				return i != 0;
			}
			catch
			{}

			return true;
		}

		/// <summary>
		/// typeX is the containing TypeInfo, or null at file level; namespaces recurse with the
		/// same typeX, so types declared in a namespace still get a null parent.
		/// </summary>
		private void ProcessCodeElements( EnvDTE.CodeElements codeElements, TypeInfo typeX )
		{
			foreach( EnvDTE.CodeElement ceX in codeElements )
			{
				switch( ceX.Kind )
				{
					case EnvDTE.vsCMElement.vsCMElementProperty:
						ProcessProperty(ceX, typeX);
						break;
					case EnvDTE.vsCMElement.vsCMElementVariable:
						ProcessVariable(ceX, typeX);
						break;
					case EnvDTE.vsCMElement.vsCMElementFunction:
						ProcessFunction(ceX, typeX);
						break;
					case EnvDTE.vsCMElement.vsCMElementEvent:
						ProcessEvent(ceX, typeX);
						break;
					case EnvDTE.vsCMElement.vsCMElementInterface:
						ProcessInterface( ceX );
						break;
					case EnvDTE.vsCMElement.vsCMElementClass:
					case EnvDTE.vsCMElement.vsCMElementStruct:
					case EnvDTE.vsCMElement.vsCMElementModule:
						ProcessType( ceX, typeX );
						break;
					case EnvDTE.vsCMElement.vsCMElementEnum:
						ProcessEnum( ceX );
						break;
					case EnvDTE.vsCMElement.vsCMElementNamespace:
						EnvDTE.CodeNamespace cns = (EnvDTE.CodeNamespace) ceX;
						ProcessCodeElements(cns.Members, typeX);
						break;
					// These kinds get no specific check but still reach the short-name check
					// below.
					case EnvDTE.vsCMElement.vsCMElementParameter:
					case EnvDTE.vsCMElement.vsCMElementAttribute:
					case EnvDTE.vsCMElement.vsCMElementDelegate:
						break;
				}

				// Runs for every element, types and namespaces included, after the kind-specific
				// processing.
				AvoidSmallDeclarationNames( typeX, ceX );
			}
		}

		/// <summary>
		/// Reports names shorter than the configured minimum, except constructors named "New" in VB
		/// and "this" in C#. Example: with a minimum of 3, a field named "id" (length 2) is
		/// reported.
		/// </summary>
		private void AvoidSmallDeclarationNames( TypeInfo typeinfo, EnvDTE.CodeElement ceX )
		{
			if( Options.Standards.DeclarationSize == false )
				return;
			
			string siName = string.Empty;
			try
			{
				// Reading the name can throw; it then stays empty and the element is skipped.
				siName = ceX.Name;
			}
			catch
			{}
			if( siName.Length == 0 )
				return;

			if( siName.Length < Options.Standards.DeclarationSizeValue )
			{
				if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB )
				{
					if( siName == "New" ) return;
				}
				else if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
				{
					if( siName == "this" ) return;
				}

				EnvDTE.CodeElement prntX = null;
				try
				{
					// At file level typeinfo is null; the resulting exception is swallowed and the
					// problem is created with no parent.
					prntX = typeinfo.CodType as EnvDTE.CodeElement;
				}
				catch
				{}

				MemberInfo info = new MemberInfo( prntX, ceX );
				Problem problem = new Problem( info, CategoryKind.Standards, 3 );

				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}

		private void ProcessInterface( EnvDTE.CodeElement ceX )
		{
			CorrectPrefixForInterface(ceX);
		}

		/// <summary>
		/// EventEngine inspects the event; when ProperDelegate is false a problem naming the event
		/// is raised. Any exception, including one from a null typeinfo, is swallowed.
		/// </summary>
		private void ProcessEvent( EnvDTE.CodeElement ceX, TypeInfo typeinfo )
		{
			try
			{
                using (EventEngine eventEngine = new EventEngine())
                {
					eventEngine.Process( typeinfo, ceX );

					if( !eventEngine.ProperDelegate )
					{
						EnvDTE.CodeElement prentX = typeinfo.CodType as EnvDTE.CodeElement;
						MemberInfo info = new MemberInfo( prentX, ceX );
						Problem problem = new Problem( info, CategoryKind.Standards, 5, ceX.Name );

						OnProblemFound( new ProblemFoundEventArgs(problem) );
					}
				}
			}
			catch
			{}
		}

		/// <summary>
		/// Designer InitializeComponent methods and API declarations, as recognised by Utils, are
		/// excluded from method analysis.
		/// </summary>
		private bool CanProcessFunction( EnvDTE.CodeElement ceX )
		{
			if( Utils.IsInitializeComponentMethod(ceX) )
				return false;

			if( Utils.IsAPIFunction(ceX) )
				return false;

			return true;
		}

		/// <summary>
		/// Order matters: type-level checks, then children, which set usage flags, then inheritance
		/// events, then dead-code analysis, which needs those flags.
		/// </summary>
		private void ProcessType( EnvDTE.CodeElement ceType, TypeInfo parentTypeinfo )
		{
			TypeInfo typeinfo = new TypeInfo( ceType );
			typeinfo.Initialize();

			ProcessType_AddGlobalsToThisTypeMembers( parentTypeinfo, typeinfo );
			try
			{
				// The checks share one try, so an exception in one skips the remaining checks for
				// this type but not its children.
				CustomAttributesMustHaveAttributeUsage( typeinfo );
				CorrectSuffixWhenInheritingTypes( typeinfo );
				EqualsAndGetHashCodeNotBothOverriden(typeinfo);
				ISerializableImplementationMissingSerializableAttribute(typeinfo);
				CorrectModifierForDeserializationConstructor( typeinfo );
				
				CountTypeMembers( typeinfo );
				TypeNamingHabbits( typeinfo );
				AnalyzeLocalConstants( typeinfo );
			}
			catch
			{}
			ProcessType_ProcessChildren(typeinfo);
				
			ProcessType_ProcessInheritance( typeinfo );
			ProcessType_AnalyzeProblems( parentTypeinfo, typeinfo );
		}

		private void ProcessEnum( EnvDTE.CodeElement ceX )
		{
			EnumsWithoutZeroValueItems( ceX );
			EnumItemsPrefixedWithEnumName(ceX);
		}

		/// <summary>
		/// VB compares case-insensitively, C# case-sensitively. Example: in enum Color, member
		/// ColorRed is reported in both languages, colorRed only in VB.
		/// </summary>
		private void EnumItemsPrefixedWithEnumName(EnvDTE.CodeElement ceX)
		{
			if( Options.Standards.EnumItemsPrefix == false )
				return;

			EnvDTE.CodeEnum ceEnum = ceX as EnvDTE.CodeEnum;
			if( ceEnum == null )
				return;

			if( ceEnum.Members.Count == 0 )
				return;

			bool isVB = (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB );
			foreach( EnvDTE.CodeElement member in ceEnum.Members )
			{
				if( isVB &&	member.Name.ToLower().StartsWith(ceX.Name.ToLower()) )
				{
					LocalInfo info = new LocalInfo(member);
					Problem problem = new Problem( info, CategoryKind.Standards, 4, member.Name );
					OnProblemFound( new ProblemFoundEventArgs(problem) );
				}
				else if( !isVB && member.Name.StartsWith(ceX.Name) )
				{
					LocalInfo info = new LocalInfo(member);
					Problem problem = new Problem( info, CategoryKind.Standards, 4, member.Name );
					OnProblemFound( new ProblemFoundEventArgs(problem) );
				}
			}
		}

		/// <summary>
		/// Reports an enum none of whose members is 0, following implicit values as previous plus
		/// one and explicit integer initializers. It returns without reporting on the first zero,
		/// when the first member has no initializer, or when an initializer is not convertible by
		/// Convert.ToInt32. Example: A = 1, B, C = 5 gives 1, 2, 5 and is reported; A = -2, B, C
		/// gives -2, -1, 0 and is not.
		/// </summary>
		private void EnumsWithoutZeroValueItems( EnvDTE.CodeElement ceX )
		{
			if( Options.Standards.EnumsZeroValue == false )
				return;

			EnvDTE.CodeEnum ceEnum = ceX as EnvDTE.CodeEnum;
			if( ceEnum == null )
				return;

			if( ceEnum.Members.Count == 0 )
				return;

			// Code model collections are indexed from 1.
			EnvDTE.CodeVariable first = (EnvDTE.CodeVariable) ceEnum.Members.Item(1);
			// A first member with no initializer has the value 0, so there is nothing to report.
			if( System.Convert.ToString( first.InitExpression ) == "" )
				return;
			
			int prev = 0;
			try
			{
				prev = Convert.ToInt32(first.InitExpression);
			}
			catch
			{
				return;
			}

			if( prev == 0 )
				return;

			int curr;
			for( int i = 2; i <= ceEnum.Members.Count; i++ )
			{
				EnvDTE.CodeVariable cur = (EnvDTE.CodeVariable) ceEnum.Members.Item(i);
				if( System.Convert.ToString(cur.InitExpression) == "" )
				{
					++prev;
					if( prev == 0 )
						return;
				}
				else
				{
					curr = 0;
					try
					{
						curr = Convert.ToInt32(cur.InitExpression);
					}
					catch
					{
						return;
					}

					if( curr == 0 )
						return;
					
					prev = curr;
				}
			}

			LocalInfo linfoX = new LocalInfo(ceX);
			Problem problem = new Problem( linfoX, CategoryKind.Standards, 11, ceX.Name );
			OnProblemFound( new ProblemFoundEventArgs(problem) );
		}

		/// <summary>
		/// Classes starting with C or c and an uppercase second character are "class prefixed", and
		/// names ending in "Class" are "class suffixed"; names starting with "CSharp" are exempt.
		/// Example: "CWidget" is reported, "Cache" is not. Enums follow the same pattern with E and
		/// "Enum", and delegates ending in "Delegate" are reported.
		/// </summary>
		private void TypeNamingHabbits( TypeInfo typeinfo )
		{
			if( Options.Standards.TypeNamingHabbit == false )
				return;
			
			string tempStr = "";
			if( typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementClass )
			{
				if( typeinfo.CodType.Name.StartsWith( "CSharp" ) )
					return;

				if( typeinfo.CodType.Name.ToUpper().StartsWith( "C" ) )
				{
					string s = typeinfo.CodType.Name.Substring(1, 1);
					if( s == s.ToUpper() )
						tempStr = "class prefixed";
				}
				else if( typeinfo.CodType.Name.EndsWith( "Class" ) )
					tempStr = "class suffixed";
			}
			else if( typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementEnum )
			{
				if( typeinfo.CodType.Name.ToUpper().StartsWith( "E" ) )
				{
					string s = typeinfo.CodType.Name.Substring(1, 1);
					if( s == s.ToUpper() )
						tempStr = "enum prefixed";
				}
				else if( typeinfo.CodType.Name.EndsWith( "Enum" ) )
					tempStr = "enum suffixed";

				// Each enum member starting with the enum's name followed by an uppercase
				// character raises a report on the enum itself. Example: enum Mode with member
				// ModeFast ("F" follows the name) is reported.
				foreach( EnvDTE.CodeElement ceX in typeinfo.CodType.Members )
				{
					if( ceX.Name.StartsWith(typeinfo.CodType.Name) )
					{
						string s = ceX.Name.Substring( typeinfo.CodType.Name.Length, 1 );
						if( s.ToUpper() == s )
						{
							MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
							Problem problem = new Problem( info, CategoryKind.Standards, 2, "enum item prefixed" );
							OnProblemFound( new ProblemFoundEventArgs(problem) );
						}
					}
				}
			}
			else if( typeinfo.CodType.Kind == EnvDTE.vsCMElement.vsCMElementDelegate )
			{
				if( typeinfo.CodType.Name.EndsWith( "Delegate" ) )
					tempStr = "delegate suffixed";
			}

			if( tempStr.Length > 0 )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.Standards, 2, tempStr );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}

		private void CountTypeMembers( TypeInfo typeinfo )
		{
			if( Options.CodeComplexity.TypeMemberCount == false )
				return;

			// Counts every direct code element of the type. Example: with a limit of 20, a type
			// with 25 members is reported with "25".
			int count = typeinfo.CodType.Members.Count;
			if( count > Options.CodeComplexity.TypeMemberCountValue )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.CodeComplexity, 5, count.ToString() );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}

		/// <summary>
		/// Expects a private deserialization constructor on sealed types and a protected one
		/// otherwise; IsSealed is compared with 1 and 0, so any other value triggers neither
		/// report.
		/// </summary>
		private void CorrectModifierForDeserializationConstructor( TypeInfo typeinfo )
		{
			if( Options.Standards.SerializationConsistency == false )
				return;

			if( typeinfo.DeserializationConstructor != null )
			{
				if( typeinfo.IsSealed == 1 
					&& typeinfo.DeserializationConstructor.Access != EnvDTE.vsCMAccess.vsCMAccessPrivate )
				{
					MemberInfo info = new MemberInfo( typeinfo.CodType as EnvDTE.CodeElement, typeinfo.DeserializationConstructor as EnvDTE.CodeElement );
					Problem problem = new Problem( info, CategoryKind.Standards, 6, "private" );
					OnProblemFound( new ProblemFoundEventArgs(problem) );
				}

				if( typeinfo.IsSealed == 0 
					&& typeinfo.DeserializationConstructor.Access != EnvDTE.vsCMAccess.vsCMAccessProtected )
				{
					MemberInfo info = new MemberInfo( typeinfo.CodType as EnvDTE.CodeElement, typeinfo.DeserializationConstructor as EnvDTE.CodeElement );
					Problem problem = new Problem( info, CategoryKind.Standards, 6, "protected" );
					OnProblemFound( new ProblemFoundEventArgs(problem) );
				}
			}
		}

		private void ISerializableImplementationMissingSerializableAttribute(TypeInfo typeinfo)
		{
			if( Options.Standards.SerializationConsistency == false )
				return;

			if( typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass
				&& typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementStruct )
				return;

			bool wasFound = false;
			// Matches each implemented interface against ISerializable by full name.
			foreach( EnvDTE.CodeType type in typeinfo.Interfaces )
			{
				if( type.FullName == typeof(System.Runtime.Serialization.ISerializable).FullName )
				{
					wasFound = true;
					break;
				}
			}

			if( wasFound && !Utils.HasAttribute( typeinfo.CodType, "System.SerializableAttribute" ) )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.Standards, 6, "attribute" );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}

		/// <summary>
		/// Reports whichever of Equals and GetHashCode is overridden alone; both or neither reports
		/// nothing.
		/// </summary>
		private void EqualsAndGetHashCodeNotBothOverriden(TypeInfo typeinfo)
		{
			if( !Options.PotentialProblems.Analyze || !Options.PotentialProblems.EqualsGetHashCode )
				return;

			if( typeinfo.OverridesEquals && !typeinfo.OverridesGetHashCode )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.PotentialProblems, 7, "Equals" );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
			else if( !typeinfo.OverridesEquals && typeinfo.OverridesGetHashCode )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.PotentialProblems, 7, "GetHashCode" );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}
		
		/// <summary>
		/// Only the first character is tested, so a name such as "Item" passes.
		/// </summary>
		private void CorrectPrefixForInterface( EnvDTE.CodeElement ceX )
		{
			if( Options.Standards.Analyze == false || Options.Standards.InterfacePrefix == false )
				return;

			if( ceX.Kind != EnvDTE.vsCMElement.vsCMElementInterface )
				return;
			
			if( ceX.Name.StartsWith("I") == false )
			{
				MemberInfo info = new MemberInfo( null, ceX );
				Problem problem = new Problem( info, CategoryKind.Standards, 1 );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}

		/// <summary>
		/// Collects base and interface full names (a failure reading either list keeps what was
		/// gathered), finds the first one listed in TypeNames, and reports when the class name
		/// lacks the suffix at the same index in TypeSuffixes. Example: if TypeNames holds
		/// "System.Exception" with suffix "Exception", class Failure deriving from it is reported
		/// and MyException is not. Only the first matching type is considered.
		/// </summary>
		private void CorrectSuffixWhenInheritingTypes( TypeInfo typeinfo )
		{
			if( Options.Standards.Analyze == false || Options.Standards.TypeInheritanceSuffix == false )
				return;

			if( typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass )
				return;

			ArrayList types = new ArrayList();
			try
			{
				foreach( EnvDTE.CodeType prnt in typeinfo.Bases )
				{
					types.Add( prnt.FullName );
				}
			}
			catch
			{}
			
			try
			{
				foreach( EnvDTE.CodeType prnt in typeinfo.Interfaces )
				{
					types.Add( prnt.FullName );
				}
			}
			catch
			{}

			if( types.Count == 0 )
				return;

			string baseName = string.Empty;
			bool breakX = false;
			foreach( string tfName in types )
			{
				foreach( string currGroup in Options.Standards.TypeNames )
				{
					if( currGroup == tfName )
					{
						try
						{
							// IndexOf returns the first equal entry, so duplicate names in
							// TypeNames use the first entry's suffix.
							int idx = Options.Standards.TypeNames.IndexOf(currGroup);
							string suf = (string) Options.Standards.TypeSuffixes[idx];
							if( !typeinfo.CodType.Name.EndsWith(suf) )
								baseName = currGroup;

							breakX = true;
							break;
						}
						catch
						{}
					}
				}

				if( breakX == true )
					break;
			}
			
			if( baseName.Length > 0 )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.Standards, 0, baseName );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}

			types = null;
		}

		/// <summary>
		/// Only direct bases are examined, compared case-insensitively with "System.Attribute".
		/// </summary>
		private void CustomAttributesMustHaveAttributeUsage( TypeInfo typeinfo )
		{
			if( Options.PotentialProblems.AtributeUsagePresence == false )
				return;

			if( typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass )
				return;

			bool isAttribute = false;
			foreach( EnvDTE.CodeType prnt in typeinfo.Bases )
			{
				if( string.Compare( prnt.FullName, "System.Attribute", true ) == 0 )
				{
					isAttribute = true;
					break;
				}
			}

			if( isAttribute == false )
				return;

			if( !Utils.HasAttribute( typeinfo.CodType, "System.AttributeUsageAttribute" ) )
			{
				MemberInfo info = new MemberInfo( null , typeinfo.CodType as EnvDTE.CodeElement );
				Problem problem = new Problem( info, CategoryKind.PotentialProblems, 10 );
				OnProblemFound( new ProblemFoundEventArgs(problem) );
			}
		}

		/// <summary>
		/// Copies the parent's private, unused members into the nested type's list as new
		/// MemberInfo objects so usage inside nested code can be recorded. Variables, API
		/// declarations, methods and properties are copied only when shared; other kinds are copied
		/// regardless. A null parent or member list copies nothing.
		/// </summary>
		private void ProcessType_AddGlobalsToThisTypeMembers( TypeInfo parentTypeinfo, TypeInfo typeinfo )
		{
			if( parentTypeinfo == null )
				return;

			if( parentTypeinfo.Members == null )
				return;
			
			foreach( MemberInfo element in parentTypeinfo.Members )
			{
				if( NotUsedPredicate(element) )
				{
					switch( element.Kind )
					{
						case DeadCodeKind.Var:
						case DeadCodeKind.API:
						case DeadCodeKind.Method:
						case DeadCodeKind.Property:
							if( element.IsShared )
							{
								typeinfo.Members.Add( new MemberInfo(element) );
								continue;
							}
							else
								continue;
					}

					typeinfo.Members.Add( new MemberInfo(element) );
				}
			}
		}
		
		/// <summary>
		/// InitializeComponent is scanned first so handlers wired there are already marked used
		/// when members are processed; errors while processing members are swallowed.
		/// </summary>
		private void ProcessType_ProcessChildren( TypeInfo typeinfo )
		{
			ProcessType_PreprocessInitializeComponent(typeinfo);

			try
			{
				ProcessCodeElements( typeinfo.CodType.Members, typeinfo );
			}
			catch
			{}
		}

		/// <summary>
		/// Finds the first InitializeComponent member of a class and, by language, marks the event
		/// handlers registered in it; non-classes and classes without it return early.
		/// </summary>
		private void ProcessType_PreprocessInitializeComponent(TypeInfo typeinfo)
		{
			if( typeinfo.CodType.Kind != EnvDTE.vsCMElement.vsCMElementClass )
				return;

			EnvDTE.CodeElement ceMethX = null;
			EnvDTE.CodeClass ccX = (EnvDTE.CodeClass) typeinfo.CodType;
			foreach( EnvDTE.CodeElement ce in ccX.Members )
			{
				if( Utils.IsInitializeComponentMethod(ce) == true )
				{
					ceMethX = ce;
					break;
				}
			}

			if( ceMethX == null )
				return;

			if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB )
			{
				CheckInitializeComponentForImplementors_VB(typeinfo, ceMethX);
			}
			else if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
			{
				CheckInitializeComponentForImplementors_CSharp(typeinfo, ceMethX);
			}
		}

		/// <summary>
		/// A plain text search for "AddHandler" avoids parsing when no handlers are added. For each
		/// DelegateArgumentExpression the last child of its qualified reference is read as a name,
		/// matched case-insensitively against function members, and the first match is marked used
		/// and an event implementor.
		/// </summary>
		private void CheckInitializeComponentForImplementors_VB( TypeInfo typeinfo, EnvDTE.CodeElement ceX )
		{
			string txt = string.Empty;
			EnvDTE.EditPoint tempEp = null;
			try
			{
				tempEp = ceX.StartPoint.CreateEditPoint();
				// GetLines treats the end line as exclusive; the text is used only for the
				// "AddHandler" test.
				txt = tempEp.GetLines( tempEp.Line, ceX.EndPoint.Line );

				if( txt.IndexOf("AddHandler") < 0 )
					return;

				Grammar.Parse( ceX );

				int idx;
				int idexL;
				string id;
				foreach( int handlerIdx in Grammar.FindAll("DelegateArgumentExpression") )
				{
					idx = Grammar.GetDirectChild( handlerIdx, VB_SymbolID.QualRefExpression );
					if( idx != 0 )
					{
						idexL = Grammar.GetChild(idx, Grammar.GetNumChildren(idx));
						id = Grammar.GetValue( idexL );

						foreach( MemberInfo member in typeinfo.Members )
						{
							if( member.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction
								&& string.Compare( member.Name, id, true ) == 0 )
							{
								member.IsUsed = true;
								member.ImplementorKind |= ImplementorKind.Event;
								break;
							}
						}
					}
				}
			}
			catch
			{}
			finally
			{
				tempEp = null;
			}
		}

		/// <summary>
		/// Every identifier in the method is matched case-insensitively against function members
		/// not yet used; a match is marked used and an event implementor only when GetDirectParent
		/// finds a ConcatenationAssignment whose second child is "+", that is a += registration.
		/// </summary>
		private void CheckInitializeComponentForImplementors_CSharp( TypeInfo typeinfo, EnvDTE.CodeElement ceX )
		{
			try
			{
				Grammar.Parse( ceX );

				string id;
				foreach( int idexIdx in Grammar.FindAll("identifier") )
				{
					id = Grammar.GetValue( idexIdx );

					MemberInfo temp = null;
					foreach( MemberInfo member in typeinfo.Members )
					{
						if( member.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction
							&& string.Compare( member.Name, id, true ) == 0 )
						{
							// An already-used match ends the search and leaves temp null, so it is
							// not processed again.
							if( member.IsUsed )
								break;
							else
							{
								temp = member;
								break;
							}
						}
					}

					if( temp != null )
					{
						int temp1 = Grammar.GetDirectParent( idexIdx, CSharp_SymbolID.ConcatenationAssignment );
						if( temp1 != 0 )
						{
							int childIdx = Grammar.GetChild( temp1, 2 );
							if( Grammar.GetValue( childIdx ) == "+" )
							{
								temp.IsUsed = true;
								temp.ImplementorKind |= ImplementorKind.Event;
							}
						}
					}
				}
			}
			catch
			{}
		}

		/// <summary>
		/// Each event pairs the type as parent with one base or interface as element.
		/// </summary>
		private void ProcessType_ProcessInheritance( TypeInfo typeinfo )
		{
			foreach( EnvDTE.CodeType prnt in typeinfo.Bases )
			{
				MemberInfo info = new MemberInfo( typeinfo.CodType as EnvDTE.CodeElement, prnt as EnvDTE.CodeElement );
				OnInheritanceFound( new InheritanceFoundEventArgs(info) );
			}

			foreach( EnvDTE.CodeType prnt in typeinfo.Interfaces )
			{
				MemberInfo info = new MemberInfo( typeinfo.CodType as EnvDTE.CodeElement, prnt as EnvDTE.CodeElement );
				OnInheritanceFound( new InheritanceFoundEventArgs(info) );
			}
		}

		/// <summary>
		/// Members owned by this type that are private and unused become possible dead code.
		/// Members copied from the parent and used here have the flag copied back to the parent
		/// entry with the same CodElement, so the parent's own analysis, which runs after its
		/// children, sees them as used. Every implementor in the list then raises ImplementorFound.
		/// </summary>
		private void ProcessType_AnalyzeProblems( TypeInfo parentTypeinfo, TypeInfo typeinfo )
		{
			foreach( MemberInfo curr in typeinfo.Members )
			{
				if( curr.AnalyzedType.FullName == typeinfo.CodType.FullName )
				{
					if( !curr.IsUsed && curr.IsPrivate )
					{
						Problem problem = new Problem( curr, CategoryKind.DeadCode );
						OnPossibleProblemFound( new PossibleProblemFoundEventArgs(problem) );
					}
				}
				else if( curr.IsUsed )
				{
					foreach( MemberInfo prnt in parentTypeinfo.Members )
					{
						if( prnt.CodElement.Equals(curr.CodElement) )
						{
							prnt.IsUsed = true;
							break;
						}
					}
				}
			}

			foreach( MemberInfo temp in typeinfo.Members )
			{
				if( temp.IsImplementor )
				{
					OnImplementorFound( new ImplementorFoundEventArgs(temp) );
				}
			}
		}

		/// <summary>
		/// Getter and setter are each processed as functions of the same type; a failure reading
		/// one does not prevent the other.
		/// </summary>
		private void ProcessProperty( EnvDTE.CodeElement ceX, TypeInfo typeinfo )
		{
			EnvDTE.CodeProperty prpX = ceX as EnvDTE.CodeProperty;
			if( prpX != null )
			{
				EnvDTE.CodeElement ceGetter;
				try
				{
					ceGetter = null;
					ceGetter = prpX.Getter as EnvDTE.CodeElement;
					if( ceGetter != null )
						ProcessFunction( ceGetter, typeinfo );
				}
				catch
				{}
		
				try
				{
					ceGetter = null;
					ceGetter = prpX.Setter as EnvDTE.CodeElement;
					if( ceGetter != null )
						ProcessFunction( ceGetter, typeinfo );
				}
				catch
				{}
			}
		}

		private void ProcessFunction( EnvDTE.CodeElement ceX, TypeInfo typeinfo )
		{
			// The stop request is checked once per function, and setting the flag here makes the
			// item, project and solution loops unwind.
			if( SyvoRix.CodeSMART2008_2K3.Globals.Utils.IsOperationStopRequested() )
			{
				m_bOperationStopped = true;
				return;
			}

			// Any exception from method analysis is swallowed so the next element still runs.
			try
			{
				if( !CanProcessFunction(ceX) )
					return;

				if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB )
				{
					ProcessFunction_VB( ceX, typeinfo );
				}
				else if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
				{
					ProcessFunction_CSharp( ceX, typeinfo );
				}
			}
			catch
			{}
		}

		private void ProcessFunction_CSharp( EnvDTE.CodeElement ceX, TypeInfo typeinfo )
		{
			// Definite problems are raised before possible ones, and the engine is disposed after
			// both lists are raised.
			using( MethodEngine me = new MethodEngine() )
			{
				me.Process_CSharp( typeinfo, ceX );

                foreach (Problem prblm in me.Problems)
				{
					OnProblemFound( new ProblemFoundEventArgs(prblm) );
				}

                foreach (Problem prblm in me.PossibleProblems)
				{
					OnPossibleProblemFound( new PossibleProblemFoundEventArgs(prblm) );
				}
			}
		}

		private void ProcessFunction_VB( EnvDTE.CodeElement ceX, TypeInfo typeinfo )
		{
			// Same flow as the C# variant, using the VB processing of the engine.
			using( MethodEngine me = new MethodEngine() )
			{
				me.Process_VB( typeinfo, ceX );

                foreach (Problem prblm in me.Problems)
				{
					OnProblemFound( new ProblemFoundEventArgs(prblm) );
				}

                foreach (Problem prblm in me.PossibleProblems)
				{
					OnPossibleProblemFound( new PossibleProblemFoundEventArgs(prblm) );
				}
			}
		}

		/// <summary>
		/// Finds initial expressions shared by several local constants that are not already
		/// declared as type constants. The first local with an expression is kept in builder; the
		/// second creates one problem for that first local, and each repeat appends ", " and its
		/// name to AdditionalInfo. Example: locals a, b and c with the same expression give one
		/// problem for a with b, then c appended.
		/// </summary>
		private void AnalyzeLocalConstants( TypeInfo typeinfo )
		{
			if( Options.Optimization.LocalConstantsPromoting == false )
				return;

			LocalInfoDictionary builder = new LocalInfoDictionary();
            ProblemDictionary problemDic = new ProblemDictionary();

			foreach( LocalInfo local in typeinfo.LocalConsts )
			{
				if( !typeinfo.Constants.ContainsKey(local.InitExpr) )
				{
					if( !builder.ContainsKey(local.InitExpr) )
						builder.Add( local.InitExpr, local );
					else
					{
						LocalInfo success;
						if( !problemDic.ContainsKey(local.InitExpr) )
						{
							success = builder[local.InitExpr];
							Problem problem = new Problem( success, CategoryKind.Optimization, 7, success.CodElement.Name );
							// The problem's Name becomes the shared expression, the key it is
							// stored under.
							problem.Name = success.InitExpr;
							problemDic.Add( success.InitExpr, problem );
						}

						Problem temp = problemDic[local.InitExpr];
						temp.AdditionalInfo = temp.AdditionalInfo + ", " + local.CodElement.Name;
					}
				}
			}

			// Raised only after all locals are scanned, so each problem carries every name, one
			// event per repeated expression.
			foreach( Problem success in problemDic.Values )
			{
				OnProblemFound( new ProblemFoundEventArgs(success) );
			}
		}

		private void ProcessVariable( EnvDTE.CodeElement ceX, TypeInfo typeinfo )
		{
			// Fields are dispatched by the current language, and any exception is swallowed.
			try
			{
				if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB )
				{
					ProcessVariable_VB( typeinfo, ceX );
				}
				else if( Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp )
				{
					ProcessVariable_CSharp( typeinfo, ceX );
				}
			}
			catch
			{}
		}

		private void ProcessVariable_VB( TypeInfo typeinfo, EnvDTE.CodeElement ceX )
		{
            using (FieldEngine fieldX = new FieldEngine())
			{
				fieldX.Process_VB( typeinfo, ceX );

                // FieldEngine findings are raised as definite problems only.
                foreach (Problem prblm in fieldX.Problems)
				{
					OnProblemFound( new ProblemFoundEventArgs(prblm) );
				}
			}
		}

		private void ProcessVariable_CSharp( TypeInfo typeinfo, EnvDTE.CodeElement ceX )
		{
			using( FieldEngine fieldX = new FieldEngine() )
			{
				fieldX.Process_CSharp( typeinfo, ceX );

                foreach (Problem prblm in fieldX.Problems)
				{
					OnProblemFound( new ProblemFoundEventArgs(prblm) );
				}
			}
		}

		/// <summary>
		/// Selects members that are candidates for dead code and for copying into nested types.
		/// </summary>
		private bool NotUsedPredicate(MemberInfo element)
		{
			return element.IsPrivate
				&& !element.IsUsed;
		}

		#endregion

		#region Methods to count elements

		/// <summary>
		/// Uses the same acceptance test as processing; any failure counts as 0 so estimating never
		/// stops the run.
		/// </summary>
		private int EstimateProject( EnvDTE.Project prjX )
		{
			try
			{
				if( !CanProcessProject(prjX) )
					return 0;
			
				return EstimateProjectItems( prjX.ProjectItems );
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Counts one unit per item at every level, folders included, recursing into sub-projects.
		/// Example: a project with one folder holding 2 files and 1 root file counts 2 + 1 + 1 = 4.
		/// </summary>
		private int EstimateProjectItems( EnvDTE.ProjectItems piXs )
		{
			int result = 0;
			foreach( EnvDTE.ProjectItem piX in piXs )
			{
				if( piX.SubProject != null )
				{
					result += EstimateProject( piX.SubProject );
				}
				else if( piX.Collection.Equals(piXs) )
				{
					if( piX.ProjectItems != null )
					{
						try
						{
							// A failure reading child items drops only that subtree's count.
							result += EstimateProjectItems( piX.ProjectItems );
						}
						catch
						{}
					}

					result++;
				}
			}

			return result;
		}

		#endregion
	}
}
