using System;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    /// <summary>
	///	Represent a pair of adjacent controls. Descripts only control of this pair
	/// ordering from up to down and from left to right. If both controls are another 
	/// then create two pairs. 
	/// </summary>
	internal class PairControls
	{
		#region Public Constructors

        /// <summary>
        /// Creates the pair and calculates its key.
        /// </summary>
        /// <param name="controlX">The first control</param>
        /// <param name="controlY">The second control.</param>
        /// <param name="direction">PairControla direction, right or down.</param>
		public PairControls(ControlWrapperRules controlX, ControlWrapperRules controlY, EDirection direction)
		{
			this.m_controlX = controlX;
			this.m_controlY= controlY;
			this.m_direction= direction;
			// The key is computed once, from the names at construction. A later rename does not
			// update it, and the Key setter can replace it.
			this.m_key=this.CalculateKey();
		}
        #endregion

        #region Private Methods
        /// <summary>
		/// Calculate the key based on the pair controls: X_Y.
		/// </summary>
		/// <returns>String key.</returns>
	    private string CalculateKey()
        {
			string labelName = "";
			string controlYName = "";
			labelName=this.m_controlX.ComponentName;
			controlYName = this.m_controlY.ComponentName;

			// Order matters. X named "lblName" and Y named "txtName" give "lblName_txtName", while
			// the swapped pair gives "txtName_lblName".
			return labelName + "_" + controlYName;
        }
		#endregion

        #region Private Fields

        private string m_key; 
		/// <summary>
		/// Pair direction, right or down.
		/// </summary>
        private EDirection m_direction; 
        private ControlWrapperRules m_controlX; 
        private ControlWrapperRules m_controlY; 
		#endregion

        #region Public Properties

        /// <summary>
        /// The setter overrides the key derived from the two component names.
        /// </summary>
        public string Key
        {
            get {
                return this.m_key; }
            set {
                this.m_key=value; }
        }

        public ControlWrapperRules FirstControl
        {
            get {return this.m_controlX; }
        }

        public ControlWrapperRules SecondControl
        {
            get {return this.m_controlY; }
        }

        public EDirection Direction
        {
            get {return this.m_direction; }
        }
        #endregion
    }
}
