/*
 * Provides standard names and name checks by delegating to a COM name builder object. The
 * constructor creates and initializes that object once with the IDE, add-in, settings, database
 * and workspace handles; each public method then forwards its arguments to the matching COM method
 * and returns its result unchanged.
 */
using SyvoRix.CodeSMART2008_2K3.Globals;
namespace SyvoRix.CodeSMART2008_2K3.Standards
{
	public enum ElementKind
	{
		ekControl = 1,
		ekVariable = 2,
		/// <summary>
		/// ekExceptionClass through ekEventHandlerClass use the same numbers, 3 to 5, as the
		/// ClassKind members.
		/// </summary>
		ekExceptionClass = 3,
		ekAttributeClass = 4,
		ekEventHandlerClass = 5,
		ekInterface = 6
	}

	public enum ClassKind
	{
		ckException = 3,
		ckAttribute = 4,
		ckEventHandler = 5
	}

	public class NameBuilder
	{
		public NameBuilder(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject,
			SolvaRen.CAppSettings AppSettingsObject_HKCU,
			SolvaRen.CAppSettings AppSettingsObject_HKLM,
			DbServer DbServerObject,
			DAO.Workspace WorkspaceObject)
		{
			m_ComNameBuilder = new AxCsNamingStandardsNet2K3.CNameBuilderClass();
			// Properties cannot be passed by ref, so the databases are copied into locals for Init
			// and then written back, letting any handle Init replaces reach DbServerObject.
			DAO.Database dbCode = DbServerObject.gDbCode;
			DAO.Database dbTeam = DbServerObject.gDbTeam;
			m_ComNameBuilder.Init(ref DteObject, ref AddinObject
				, ref AppSettingsObject_HKCU, ref AppSettingsObject_HKLM
				, ref dbCode, ref dbTeam
				, ref WorkspaceObject);
			DbServerObject.gDbTeam = dbTeam;
			DbServerObject.gDbCode = dbCode;
		}

		public string GetStdControlName(string SignificantText, string ControlTypeFulName, SolvaRen.EFileType CurrentLanguage)
		{
			return m_ComNameBuilder.GetStdControlName(SignificantText, ControlTypeFulName, CurrentLanguage);
		}

		public string GetStdVariableName(string VariableName, string VariableTypeFullName, short VarPosition, SolvaRen.EFileType CurrentLanguage)
		{
			// VarPosition is a by-value parameter, so a change the COM call makes through ref
			// stays local and never reaches the caller.
			return m_ComNameBuilder.GetStdVariableName(VariableName, VariableTypeFullName, ref VarPosition, CurrentLanguage);
		}

		public string GetStdClassName(string SignificantText, ClassKind AClassKind)
		{
			return m_ComNameBuilder.GetStdClassName(SignificantText, AClassKind);
		}

		public bool ConformsToStandards(string Name, ElementKind AnElementKind)
		{
			return m_ComNameBuilder.ConformsToStandards(Name, AnElementKind);
		}

		private AxCsNamingStandardsNet2K3.CNameBuilder m_ComNameBuilder;
	}
}
