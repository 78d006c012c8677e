/*
 * Opens the naming-standards customization UI through the COM name builder object. Either
 * constructor creates and initializes that object, and ShowManager then calls Customize on it.
 */
using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.Standards
{
	public class StandardsManager
	{
		public StandardsManager(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject,
			SolvaRen.CAppSettings AppSettingsObject_HKCU,
			SolvaRen.CAppSettings AppSettingsObject_HKLM,
			DbServer DbServerObject,
			DAO.Workspace WorkspaceObject)
		{
			m_ComNameBuilder = new AxCsNamingStandardsNet2K3.CNameBuilderClass();
			// Locals are needed because properties cannot be passed by ref; assigning them back
			// afterwards carries any handles Init replaced into DbServerObject.
			DAO.Database dbCode = DbServerObject.gDbCode;
			DAO.Database dbTeam = DbServerObject.gDbTeam;
			m_ComNameBuilder.Init(ref DteObject, ref AddinObject
				, ref AppSettingsObject_HKCU, ref AppSettingsObject_HKLM
				, ref dbCode, ref dbTeam
				, ref WorkspaceObject);
			DbServerObject.gDbTeam = dbTeam;
			DbServerObject.gDbCode = dbCode;
		}

		/// <summary>
		/// Takes the databases directly, so a handle that Init replaces only changes these
		/// parameters, not the caller's variables.
		/// </summary>
		public StandardsManager(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject,
			SolvaRen.CAppSettings AppSettingsObject_HKCU,
			SolvaRen.CAppSettings AppSettingsObject_HKLM,
			DAO.Database DBPers, DAO.Database DBTeam,
			DAO.Workspace WorkspaceObject)
		{
			m_ComNameBuilder = new AxCsNamingStandardsNet2K3.CNameBuilderClass();
			m_ComNameBuilder.Init(ref DteObject, ref AddinObject
				, ref AppSettingsObject_HKCU, ref AppSettingsObject_HKLM
				, ref DBPers, ref DBTeam
				, ref WorkspaceObject);
		}

		public void ShowManager()
		{
			m_ComNameBuilder.Customize();
		}


		private AxCsNamingStandardsNet2K3.CNameBuilder m_ComNameBuilder;
	}
}
