/*
 * Keeps PairControls items in a typed wrapper over CollectionBase's untyped list. Each read casts
 * back to PairControls, and a typed enumerator lets foreach yield PairControls directly. The copy
 * constructors and both AddRange overloads append items one at a time through Add, so the new
 * collection holds the same pair objects, not copies.
 */
using System;
using System.Collections;  
 

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	/// <summary>
	/// A collection (strongly typed) that contains PairControls instances. 
	/// </summary>
	internal class PairControlsCollection : CollectionBase
	{
		public PairControlsCollection()
		{
		}

		public PairControlsCollection(PairControlsCollection paivalue)
		{
			this.AddRange(paivalue);
		}

		public void AddRange(PairControlsCollection paivalue)
		{
			for(int i=0; i<paivalue.Count; i++)
			{
				this.Add(paivalue[i]);
			}
		}
       
		public PairControlsCollection(PairControls[] paiValue)
		{
			this.AddRange(paiValue);
		}

		public void AddRange(PairControls[] paiValue)
		{
			for(int i=0; i<paiValue.Length; i++)
			{
				this.Add(paiValue[i]);
			}
		}

		public PairControls this[int intIndex]
		
		{
			get
			{
				// The cast is needed because List is CollectionBase's untyped IList.
				return (PairControls)this.List[intIndex];
			}
			set
			{
				this.List[intIndex] = value;
			}
		}

		public int Add(PairControls paiValue)
		{
			return this.List.Add(paiValue);
		}

		/// <summary>
		/// PairControls does not override Equals, so Contains, IndexOf and Remove match by
		/// reference. A new pair built from the same two controls, with the same Key, is not found.
		/// </summary>
		public bool Contains(PairControls paiValue)
		{
			return this.List.Contains(paiValue);
		}

		public void CopyTo(PairControls[] paiArray, int intIndex)
		{
			this.List.CopyTo(paiArray, intIndex);
		}

		public int IndexOf(PairControls paiValue)
		{
			return this.List.IndexOf(paiValue);
		}

		public void Insert(int intIndex, PairControls paiValue)
		{
			this.List.Insert(intIndex, paiValue);
		}
            
		public void Remove(PairControls paiValue)
		{
			this.List.Remove(paiValue);
		}
        
		/// <summary>
		/// The new modifier hides CollectionBase.GetEnumerator. A foreach over a variable typed as
		/// this collection gets the typed enumerator, while code going through IEnumerable still
		/// gets the base one.
		/// </summary>
		public new PairControlsEnumerator GetEnumerator()
		{
			return new PairControlsEnumerator(this);
		}
                
		public class PairControlsEnumerator : IEnumerator
		{
			
			private IEnumerator iEnbaseEnumerator;
			
			public PairControlsEnumerator(PairControlsCollection paimappings)
			{
				// The cast to IEnumerable reaches CollectionBase's enumerator. Calling the hiding
				// GetEnumerator here would construct another PairControlsEnumerator and recurse
				// without end.
				this.iEnbaseEnumerator = ((IEnumerable)(paimappings)).GetEnumerator();
			}
                
			public PairControls Current
			{
				get
				{
					return (PairControls)(this.iEnbaseEnumerator.Current);
				}
			}
            
			object IEnumerator.Current
			{
				get
				{
					return this.iEnbaseEnumerator.Current;
				}
			}
            
			/// <summary>
			/// The public members and the explicit IEnumerator members all forward to the same base
			/// enumerator, so they share one position.
			/// </summary>
			public bool MoveNext()
			{
				return this.iEnbaseEnumerator.MoveNext();
			}

			
			bool IEnumerator.MoveNext()
			{
				return this.iEnbaseEnumerator.MoveNext();
			}
            
			public void Reset()
			{
				this.iEnbaseEnumerator.Reset();
			}
            
			void IEnumerator.Reset()
			{
				this.iEnbaseEnumerator.Reset();
			}
		}
	}
	}
