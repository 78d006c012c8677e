namespace SyvoRix.CodeSMART2008_2K5.ExtFind {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator"+
        "", "8.0.0.0")]
    internal sealed class MySettings : global::System.Configuration.ApplicationSettingsBase {
        
        private static MySettings m_Value;
        
        private static object m_SyncObject = new object();
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public static MySettings Value
        {
        	get
        	{
        		if ((m_Value == null))
        		{
        			global::System.Threading.Monitor.Enter(m_SyncObject);
        			try
        			{
        				if ((m_Value == null))
        				{
        					m_Value = new MySettings();
        				}
        			}
        			finally
        			{
        				global::System.Threading.Monitor.Exit(m_SyncObject);
        			}
        		}
        		return m_Value;
        	}
        }
    }
}
