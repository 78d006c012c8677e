namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	/// <summary>
	/// Implement a simple Pair (two elements-tuple) added in some Direction
	/// </summary>
	internal class PairControls
	{
	
		/// <summary>
		/// First Element of the pair
		/// </summary>
		private ControlWrapperRules m_controlX;
			
		/// <summary>
		/// Second Element of the pair
		/// </summary>
		private ControlWrapperRules m_controlY;

		/// <summary>
		/// Key property of the type string
		/// </summary>
		private string m_key;
		 
		/// <summary>
		/// Orientation
		/// </summary>
		private EDirection m_direction;

		/// <summary>
		/// The key is computed once here from the two component names; renaming a control later
		/// leaves this key unchanged.
		/// </summary>
		public PairControls(ControlWrapperRules controlX,  ControlWrapperRules controlY, EDirection direction)
		{
			m_controlX = controlX;
			m_controlY = controlY;
			m_direction = direction;
			m_key = CalculateKey();
		}


		/// <summary>
		/// The key depends on order, so (a,b) gives "a_b" and (b,a) gives "b_a"; direction plays no
		/// part in it.
		/// </summary>
		private string CalculateKey()
		{
			string sX = m_controlX.ComponentName; 
			string sY = m_controlY.ComponentName; 
			return sX + "_" + sY;		
		}

		/// <summary>
		/// The setter lets callers replace the computed key, so a key need not match the current
		/// control names.
		/// </summary>
		public string Key
		{
			get
			{
				return m_key;
			}
			set
			{
				m_key = value;
			}
		}

		public ControlWrapperRules FirstControl
		{
			get
			{
				return m_controlX;
			}
		}

		public ControlWrapperRules SecondControl
		{
			get
			{
				return m_controlY;
			}
		}

		public EDirection Direction
		{
			get
			{
				return m_direction;
			}
		}
	}
	}
