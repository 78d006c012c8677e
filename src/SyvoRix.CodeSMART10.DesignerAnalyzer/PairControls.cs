/*
 * Pairs two ControlWrapperRules with an EDirection and keys the pair by their component names
 * joined with an underscore. For example, button1 and label1 give button1_label1. The key is built
 * once in the constructor, so it does not follow later renames, and swapping the controls gives a
 * different key. The Key setter can overwrite it.
 */
namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
	/// <summary>
	/// Represents a pair of components as a class.
	/// </summary>
	internal class PairControls
	{

		private ControlWrapperRules m_controlX;
		private ControlWrapperRules m_controlY;
		private string m_key;
		private EDirection m_direction;

		public PairControls(ControlWrapperRules controlX, ControlWrapperRules controlY, EDirection direction)
		{
			m_controlX = controlX;
			m_controlY = controlY;
			m_direction = direction;
			m_key = CalculateKey();
		}//PairControls
		private string CalculateKey()
		{
			string sControlX = m_controlX.ComponentName;
			string sControlY = m_controlY.ComponentName;
			return sControlX + "_" + sControlY;
		}//CalculateKey

		public string Key
		{
			get	{return m_key;}
			set {m_key = value;}
		}

		public ControlWrapperRules FirstControl
		{
			get{return m_controlX;}
		}

		public ControlWrapperRules SecondControl
		{
			get{return m_controlY;}
		}

		public EDirection Direction
		{
			get{return m_direction;}
		}


	}//PairControls
}//SyvoRix.CodeSMART10.DesignerAnalyzer
