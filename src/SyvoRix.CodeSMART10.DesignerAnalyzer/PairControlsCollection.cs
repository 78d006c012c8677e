using System;
using System.Collections;
 
namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
	/// <summary>
	/// A collection that stores 'PairControls' objects.
	/// </summary>
	internal class PairControlsCollection : CollectionBase
	{
		/// <summary>
		/// Typed wrapper over CollectionBase; all storage goes through the untyped List, so the
		/// casts in the indexer and enumerator fail only if something other than PairControls was
		/// stored.
		/// </summary>
		public PairControlsCollection() : base() 
		{
		}

		/// Initializes a new instance of 'PairControlsCollection' based on another 'PairControlsCollection'.
		/// <param name='paivalue'>A 'PairControlsCollection' containing values to add to the collection.</param>
		public PairControlsCollection(PairControlsCollection paivalue) : base() 
		{
			// Copies references only; the pairs themselves are shared with the source collection.
			this.AddRange(paivalue);
		}

		/// Adds the contents of another 'PairControlsCollection' to the end of the collection.
		/// <param name='paivalue'>A 'PairControlsCollection' containing values to add to the collection.</param>
		public void AddRange(PairControlsCollection paivalue) 
		{
			// Reads Count on every pass, so passing this collection as its own source keeps
			// growing it and never ends.
			for (int i = 0; (i < paivalue.Count); i = (i + 1)) {
				this.Add(paivalue[i]);
			}
		}//AddRange

		
		/// Initializes a new instance of 'PairControlsCollection' containing 'PairControls []'.
		/// <param name='paivalue'>A 'PairControls []' containing values to add to the collection.</param>
		public PairControlsCollection(PairControls[] paivalue) : base() 
		{
			this.AddRange(paivalue);
		}

		/// Adds the members of a 'PairControls []' to the end of the collection.
		/// <param name='paivalue'>A 'PairControls []' containing values to add to the collection.</param>
		public void AddRange(PairControls[] paivalue) 
		{
			// A null array throws NullReferenceException before anything is added.
			for (int i = 0; (i < paivalue.Length); i = (i + 1)) {
				this.Add(paivalue[i]);
			}
		}


		public PairControls this[int intindex] 
		{
			get {return ((PairControls)(List[intindex]));}
			set {List[intindex] = value;}
		}

		/// Adds 'paivalue' to the end of the collection.
		/// <param name='paivalue'>The 'PairControls' value to add.</param>
		/// <remarks>Returns the index at which 'paivalue' was added.</remarks>
		public int Add(PairControls paivalue) 
		{
			// Returns the new index; null and duplicates are accepted.
			return List.Add(paivalue);
		}


		/// Determines whether a value is in the collection.
		/// <param name='paivalue'>The 'PairControls' value to locate in the collection.</param>
		/// <remarks>A value of true is returned if 'paivalue' is located in the collection; otherwise, false is returned.</remarks>
		public bool Contains(PairControls paivalue) 
		{
			// Contains, IndexOf and Remove use reference equality, since PairControls does not
			// override Equals; a separate pair with the same Key is not found.
			return List.Contains(paivalue);
		}


		/// Copies the collection to a one-dimensional array, beginning at a specified index.
		/// <param name='paiarray'>A one-dimensional 'Array' to receive the values.</param>
		/// <param name='intindex'>An 'Int32' indicating the location in 'paiarray' to begin inserting values.</param>
		public void CopyTo(PairControls[] paiarray, int intindex) 
		{
			List.CopyTo(paiarray, intindex);
		}

		/// Returns the index of a value in the collection, if found; otherwise, -1.
		/// <param name='paivalue'>The 'PairControls' value to locate in the collection.</param>
		/// <remarks>The index of 'paivalue' if found in the list; otherwise, -1.</remarks>
		public int IndexOf(PairControls paivalue) 
		{
			return List.IndexOf(paivalue);
		}


		/// Inserts 'paivalue' into the collection at the specified index.
		/// <param name='paivalue'>The 'PairControls' value to insert.</param>
		/// <param name='intindex'>A 32-bit integer that specifies the index at which 'paivalue' is inserted.</param>
		public void Insert(int intindex, PairControls paivalue) 
		{
			List.Insert(intindex, paivalue);
		}

		/// Removes 'paivalue' from the collection.
		/// <param name='paivalue'>The 'PairControls' value to remove.</param>
		public void Remove(PairControls paivalue) 
		{
			// Removes only the first match and does nothing if the value is absent.
			List.Remove(paivalue);
		}

		/// Returns an enumerator that can iterate through the collection.
		public new PairControlsEnumerator GetEnumerator() 
		{
			// Hides the base GetEnumerator so foreach yields PairControls without a cast.
			return new PairControlsEnumerator(this);
		}


		public class PairControlsEnumerator : IEnumerator 
		{
			private IEnumerator iEnbaseEnumerator;
				
				
			public PairControlsEnumerator(PairControlsCollection paimappings) 
			{
				// Wraps the list's own enumerator, so changing the collection during enumeration
				// makes MoveNext throw InvalidOperationException.
				this.iEnbaseEnumerator = ((IEnumerable)(paimappings)).GetEnumerator();
			}

			public PairControls Current 
			{
				get {return ((PairControls)(iEnbaseEnumerator.Current));}
			}
				
			object IEnumerator.Current 
			{
				get {return iEnbaseEnumerator.Current;}
			}
				
			public bool MoveNext() 
			{
				return iEnbaseEnumerator.MoveNext();
			}
			bool IEnumerator.MoveNext() 
			{
				return iEnbaseEnumerator.MoveNext();
			}
				
			public void Reset() 
			{
				iEnbaseEnumerator.Reset();
			}
			void IEnumerator.Reset() 
			{
				iEnbaseEnumerator.Reset();
			}
		}//PairControlsCollection.Enumerator
	}//PairControlsCollection-CollectionBase
}//SyvoRix.CodeSMART10.DesignerAnalyzer
