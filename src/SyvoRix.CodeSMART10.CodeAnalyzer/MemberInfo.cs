using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// This class is holds information about one CodeElement found
	/// while parsing a class.
	/// </summary>
	internal class MemberInfo : IElement
	{
		#region members
		/// <summary>
		/// The element of this member.
		/// </summary>
		EnvDTE.CodeElement m_ceElement;

		/// <summary>
		/// The analyzed type element.
		/// </summary>
		EnvDTE.CodeElement m_ceAnalyzedType;

		/// <summary>
		/// What kind of object is this?
		/// </summary>
		DeadCodeKind m_kind;

		/// <summary>
		/// Used flag.
		/// </summary>
		bool m_isUsed;

		/// <summary>
		/// The signature of this element.
		/// </summary>
		string m_sSignature;

		/// <summary>
		/// The (start) line number of this member.
		/// </summary>
		int m_iLine;

		/// <summary>
		/// The (start) column number of this member.
		/// </summary>
		int m_iCol;

		/// <summary>
		/// End line number of this member.
		/// </summary>
		int m_iEndLine;

		/// <summary>
		/// End column number of this member.
		/// </summary>
		int m_iEndCol;

		/// <summary>
		/// Is this an interface re-implementor, Base Class Method Implementor,
		/// or a generic Inheritance Implementor?
		/// </summary>
		ImplementorKind m_implKind;

		/// <summary>
		/// Private or public member?
		/// </summary>
		bool m_isPrivate = false;

		/// <summary>
		/// Is this member a constant?
		/// </summary>
		bool m_isConstant = false;

		/// <summary>
		/// Static?
		/// </summary>
		bool m_isShared = false;
		#endregion

		/// <summary>
		/// Initializes a new instance of the <see cref="MemberInfo"/> class.
		/// </summary>
		/// <param name="typeX">Analyzed Type element..</param>
		/// <param name="ceX">The element X.</param>
		public MemberInfo(EnvDTE.CodeElement typeX, EnvDTE.CodeElement ceX)
		{
			m_ceAnalyzedType = typeX;
			m_ceElement = ceX;
			// NotSet makes Kind compute itself on first read.
			m_kind = DeadCodeKind.NotSet;
			m_isPrivate = false;
			m_isShared = false;
			m_isConstant = false;

			Init();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MemberInfo"/> class.
		/// </summary>
		/// <param name="memberX">Source instance.</param>
		public MemberInfo(MemberInfo memberX)
		{
			// Only identity and flags are copied; Init resets usage, positions, signature and
			// implementor kind, so the copy recomputes them on demand.
			m_ceAnalyzedType = memberX.AnalyzedType;
			m_ceElement = memberX.CodElement;
			m_kind = memberX.Kind;
			m_isPrivate = memberX.IsPrivate;
			m_isShared = memberX.IsShared;
			m_isConstant = memberX.IsConstant;

			Init();
		}

		/// <summary>
		/// Initializes this instance.
		/// </summary>
		private void Init()
		{
			m_isUsed = false;
			m_sSignature = null;
			// -1 marks a position not yet read, so Line, Col, EndLine and EndCol load it lazily.
			m_iLine = -1;
			m_iCol = -1;
			m_iEndLine = -1;
			m_iEndCol = -1;
			m_implKind = ImplementorKind.NotSet;
		}

		/// <summary>
		/// Gets the analyzed type.
		/// </summary>
		/// <value>The element.</value>
		public EnvDTE.CodeElement AnalyzedType
		{
			get { return m_ceAnalyzedType; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance is constant.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is constant; otherwise, <c>false</c>.
		/// </value>
		public bool IsConstant
		{
			get { return m_isConstant; }
			set { m_isConstant = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance is private.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is private; otherwise, <c>false</c>.
		/// </value>
		public bool IsPrivate
		{
			get { return m_isPrivate; }
			set { m_isPrivate = value; }
		}
		
		/// <summary>
		/// Gets or sets a value indicating whether this instance is shared/static.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is shared; otherwise, <c>false</c>.
		/// </value>
		public bool IsShared
		{
			get { return m_isShared; }
			set { m_isShared = value; }
		}

		/// <summary>
		/// Gets or sets the kind of the implementor.
		/// </summary>
		/// <value>The kind of the impl.</value>
		public ImplementorKind ImplementorKind
		{
			get
			{
				// NotSet triggers a compute on first read; a setter value other than NotSet is
				// kept.
				if (m_implKind == ImplementorKind.NotSet)
				{
					m_implKind = GetImplKind();
				}
				return m_implKind;
			}
			set { m_implKind = value; }
		}

		/// <summary>
		/// Gets a value indicating whether this instance is implementor.
		/// </summary>
		/// <value>
		///     <c>true</c> if this instance is a type implementor; otherwise, <c>false</c>.
		/// </value>
		public bool IsImplementor
		{
			// None means no overload or override flag applies, so only members with at least one
			// flag count as implementors.
			get { return (ImplementorKind != ImplementorKind.None); }
		}

		/// <summary>
		/// Gets the kind of imlementor.
		/// </summary>
		/// <returns></returns>
		private ImplementorKind GetImplKind()
		{
			// only supports properties and functions
			if (m_ceElement.Kind != EnvDTE.vsCMElement.vsCMElementFunction &&
			    m_ceElement.Kind != EnvDTE.vsCMElement.vsCMElementProperty)
				return ImplementorKind.None;

			ImplementorKind kind = ImplementorKind.None;

			if (m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction)
			{
				EnvDTE80.CodeFunction2 cf = (EnvDTE80.CodeFunction2) m_ceElement;

				// The flags combine, so an overloaded virtual method gets both Overload and
				// Virtual.
				if (cf.IsOverloaded)
					kind |= ImplementorKind.Overload;
				
				if (cf.OverrideKind == EnvDTE80.vsCMOverrideKind.vsCMOverrideKindAbstract)
					kind |= ImplementorKind.Abstract;

				if (cf.OverrideKind == EnvDTE80.vsCMOverrideKind.vsCMOverrideKindOverride)
					kind |= ImplementorKind.Override;

				if (cf.OverrideKind == EnvDTE80.vsCMOverrideKind.vsCMOverrideKindVirtual)
					kind |= ImplementorKind.Virtual;
			}
			else if (m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementProperty)
			{
				// Unlike functions, properties are cast with 'as', and one that isn't
				// CodeProperty2 yields None.
				EnvDTE80.CodeProperty2 cp = m_ceElement as EnvDTE80.CodeProperty2;

				if (cp != null)
				{
					if (cp.OverrideKind == EnvDTE80.vsCMOverrideKind.vsCMOverrideKindAbstract)
						kind |= ImplementorKind.Abstract;

					if (cp.OverrideKind == EnvDTE80.vsCMOverrideKind.vsCMOverrideKindOverride)
						kind |= ImplementorKind.Override;

					if (cp.OverrideKind == EnvDTE80.vsCMOverrideKind.vsCMOverrideKindVirtual)
						kind |= ImplementorKind.Virtual;
				}
			}

			return kind;
		}
		#region IElement Members

		/// <summary>
		/// Gets the kind of element.
		/// </summary>
		/// <returns>Get the kind.</returns>
		private DeadCodeKind GetElementKind()
		{
			EnvDTE.vsCMElement kind = m_ceElement.Kind;
			switch (kind)
			{
				case EnvDTE.vsCMElement.vsCMElementFunction:
					// A function declared as an external API is reported as API rather than
					// Method.
					if(Utils.IsAPIFunction(m_ceElement))
						return DeadCodeKind.API;
					return DeadCodeKind.Method;
				case EnvDTE.vsCMElement.vsCMElementProperty:
					return DeadCodeKind.Property;
				case EnvDTE.vsCMElement.vsCMElementVariable:
					EnvDTE.CodeVariable element = (EnvDTE.CodeVariable) m_ceElement;
					if (element.IsConstant)
					{
						// Constants whose parent is an enum are enum items, not constants.
						if (element.Parent is EnvDTE.CodeEnum)
							return DeadCodeKind.EnumItem;
						return DeadCodeKind.Const;
					}
					return DeadCodeKind.Var;		 
				case EnvDTE.vsCMElement.vsCMElementDeclareDecl:
					return DeadCodeKind.API;
				case EnvDTE.vsCMElement.vsCMElementEvent:
					return DeadCodeKind.Event;
				case EnvDTE.vsCMElement.vsCMElementEnum:
					return DeadCodeKind.Enum;
				case EnvDTE.vsCMElement.vsCMElementDelegate:
					return DeadCodeKind.Delegate;
				case EnvDTE.vsCMElement.vsCMElementStruct:
					return DeadCodeKind.Struct;
				case EnvDTE.vsCMElement.vsCMElementInterface:
					return DeadCodeKind.Interface;
				case EnvDTE.vsCMElement.vsCMElementClass:
					return DeadCodeKind.Class;
			}

			return DeadCodeKind.None;
		}

		/// <summary>
		/// Gets or sets the kind of element.
		/// </summary>
		/// <value>The kind.</value>
		public DeadCodeKind Kind
		{
			get
			{
				// NotSet triggers a compute on first read; a setter value other than NotSet is
				// kept.
				if (m_kind == DeadCodeKind.NotSet)
				{
					m_kind = GetElementKind();
				}
				return m_kind;
			}
			set { m_kind = value; }
		}

		/// <summary>
		/// Gets the codelement
		/// </summary>
		/// <value></value>
		public EnvDTE.CodeElement CodElement
		{
			get { return m_ceElement; }
		}

		/// <summary>
		/// Gets the signature.
		/// </summary>
		/// <value>The signature.</value>
		public string Signature
		{
			get
			{
				if (m_sSignature == null)
					m_sSignature = Utils.GetSignature(m_ceElement);
				return m_sSignature;
			}
		}

		/// <summary>
		/// Gets the name of the member.
		/// </summary>
		public string Name
		{
			// The name is read from the code element on each call.
			get { return m_ceElement.Name; }
		}

		/// <summary>
		/// Gets the line number of the member.
		/// </summary>
		public int Line
		{
			get
			{
				// When m_ceElement is null or the language is neither C# nor VB, Line stays -1.
				if (m_iLine == -1 && m_ceElement != null)
				{
					// get the line only if not already set
					if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
					{
						// C#
						if (m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction ||
							m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementDeclareDecl)
						{
							try
							{
								// verify this is indeed the name, some functions
								// have documentation above them, so the base point will be in 
								// a previous location.
								EnvDTE.EditPoint ep = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate).CreateEditPoint();
								// The navigate point may land before the name, on leading
								// documentation, so its text is checked against the name before it
								// is used.
								if (ep.GetText(m_ceElement.Name.Length) == m_ceElement.Name)
								{
									m_iLine = ep.Line;
								}
							}
							catch { }

							// if not found via the above approach, which is a very
							// low performing fallback, try it the other way.
							if (m_iLine == -1)
							{
								// the header point in C# is the name point
								try { m_iLine = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartHeader).Line; }
								catch { }
							}
						}
						else if (m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementProperty)
						{
							// the base point in C# is the name start
							try { m_iLine = m_ceElement.StartPoint.Line; }
							catch { }
						}
						else
						{
							try { m_iLine = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate).Line; }
							catch { }
						}
						
						if (m_iLine == -1)
						{
							// This last fallback does not catch; if StartPoint throws, the
							// exception reaches the caller. The end line is set with the start
							// line.
							m_iLine = m_ceElement.StartPoint.Line;
							m_iEndLine = m_iLine;
						}
					}
					else if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
					{
						// VB
						try { m_iLine = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartName).Line; }
						catch { }

						if (m_iLine == -1)
						{
							m_iLine = m_ceElement.StartPoint.Line;
							m_iEndLine = m_iLine;
						}
					}
				}
				return m_iLine;
			}
		}

		/// <summary>
		/// Gets the column number of the member.
		/// </summary>
		public int Col
		{
			get 
			{
				if (m_iCol == -1 && m_ceElement != null)
				{
					// get the column only if not already set
					if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
					{
						// C#
						if (m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementFunction ||
							m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementDeclareDecl)
						{
							try
							{
								// verify this is indeed the name, some functions
								// have documentation above them, so the base point will be in 
								// a previous location.
								EnvDTE.EditPoint ep = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate).CreateEditPoint();
								if (ep.GetText(m_ceElement.Name.Length) == m_ceElement.Name)
								{
									m_iCol = ep.LineCharOffset;
								}
							}
							catch { }


							// if not found via the above approach, which is a very
							// low performing fallback, try it the other way.
							if (m_iCol == -1)
							{
								try
								{
									EnvDTE.EditPoint ep1 = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartHeader).CreateEditPoint();
									EnvDTE.EditPoint ep2 = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint();
							
									// The scan moves one character at a time from the header to
									// the body start, taking the first spot where the name's text
									// begins.
									while (ep2.GreaterThan(ep1))
									{
										string s = ep1.GetText(m_ceElement.Name.Length);
										if (s.IndexOf(m_ceElement.Name) == 0)
										{
											m_iCol = ep1.LineCharOffset;
											break;
										}
										ep1.CharRight();
									}
								}
								catch { }
							}
						}
						else if (m_ceElement.Kind == EnvDTE.vsCMElement.vsCMElementProperty)
						{
							try
							{
								// verify the col is indeed the name, sometimes
								// it could be inside the documentation or an otherwise
								// location
								EnvDTE.EditPoint ep1 = m_ceElement.StartPoint.CreateEditPoint();
								EnvDTE.EditPoint ep2 = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint();
						
								// The scan starts at the property's start point, which may be in
								// documentation, and walks to the body until the name appears.
								while (ep2.GreaterThan(ep1))
								{
									string s = ep1.GetText(m_ceElement.Name.Length);
									if (s.IndexOf(m_ceElement.Name) == 0)
									{
										m_iCol = ep1.LineCharOffset;
										break;
									}
									ep1.CharRight();
								}
							}
							catch { }
						}
						else
						{
							try { m_iCol = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate).LineCharOffset; }
							catch { }
						}
						if (m_iCol == -1)
						{
							// This last fallback also sets the end column, so EndCol no longer
							// adds the name length.
							m_iCol = m_ceElement.StartPoint.LineCharOffset;
							m_iEndCol = m_iCol;
						}

					}
					else if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
					{
						// VB
						try { m_iCol = m_ceElement.GetStartPoint(EnvDTE.vsCMPart.vsCMPartName).LineCharOffset; }
						catch { }

						if (m_iCol == -1)
						{
							m_iCol = m_ceElement.StartPoint.LineCharOffset;
							m_iEndCol = m_iCol;
						}
					}
				}
				return m_iCol;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance is used.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is used; otherwise, <c>false</c>.
		/// </value>
		public bool IsUsed
		{
			get { return m_isUsed; }
			set { m_isUsed = value; }
		}

		/// <summary>
		/// Gets or sets the end line number.
		/// </summary>
		/// <value>The end line.</value>
		public int EndLine
		{
			get
			{
				if (m_iEndLine == -1)
				{
					// When no end line is known, it is taken as the start line, which may itself
					// be loaded here.
					m_iEndLine = this.Line;
				}
				return m_iEndLine;
			}
			set { m_iEndLine = value;}
		}

		/// <summary>
		/// Gets or sets the end column number.
		/// </summary>
		/// <value>The end col.</value>
		public int EndCol
		{
			get
			{
				if (m_iEndCol == -1)
				{
					// With no end column, the name's span is assumed. A name of length 5 at column
					// 9 gives 14.
					m_iEndCol = Col + m_ceElement.Name.Length;
				}
				return m_iEndCol;
			}
			set { m_iEndCol = value; }
		}

		#endregion
	}
}
