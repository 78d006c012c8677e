/*
 * Typed list of PairControls built on CollectionBase, with a typed indexer, add, search and
 * removal members, and an enumerator that casts each item, so callers get PairControls without
 * casts. Contains, IndexOf and Remove rely on Equals, which PairControls does not override, so
 * they match only the same instance.
 */
using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Collection of pairs of controls. 
	/// </summary>
	internal class PairControlsCollection:CollectionBase
	{
public PairControlsCollection(){}
/// <summary>
/// Copies the entries of another collection or array in order; the pairs themselves are shared, not
/// cloned.
/// </summary>
public PairControlsCollection(PairControlsCollection paivalue)
{
	this.AddRange(paivalue);
}

public  void AddRange(PairControlsCollection paivalue)
{
	for (int i = 0; i < paivalue.Count; i++)
	{
		this.Add(paivalue[i]);
	}
}

public PairControlsCollection(PairControls[] paivalue)
{
	this.AddRange(paivalue);
}

public  void AddRange(PairControls[] paivalue)
{
	for (int i = 0; i < paivalue.Length; i++)
	{
		this.Add(paivalue[i]);
	}
}

public PairControls this[int intindex] 
{
	get
	{
		return ((PairControls) (List[intindex]));
	}
	set
	{
		List[intindex]=value;
	}
}

public int Add(PairControls paivalue)
{
	// Returns the new item's index; CollectionBase's default validation rejects a null item with
	// an exception.
	return List.Add(paivalue);
}

public bool Contains(PairControls paivalue)
{
	return List.Contains(paivalue);
}

public void CopyTo(PairControls[] paiarray, int intindex)
{
	((ICollection) (this)).CopyTo(paiarray, intindex);
}

public int IndexOf(PairControls paivalue)
{
	return List.IndexOf(paivalue);
}

public void Insert(int intindex, PairControls paivalue)
{
	List.Insert(intindex, paivalue);
}

public void Remove(PairControls paivalue)
{
	List.Remove(paivalue);
}

/// <summary>
/// Hides the base GetEnumerator so that foreach over this type yields typed PairControls.
/// </summary>
public new  PairControlsEnumerator GetEnumerator()
{
	return new PairControlsEnumerator(this);
}

//Nested Enumerator class
public class PairControlsEnumerator : System.Collections.IEnumerator
{

	#region Private Fields
private IEnumerator	iEnbaseEnumerator;
	#endregion

	#region Public Constructors
public PairControlsEnumerator(PairControlsCollection paimappings)
{
	// Wraps the base list enumerator; MoveNext and Reset forward to it, and Current casts its
	// item.
	iEnbaseEnumerator = ((System.Collections.IEnumerable)(paimappings)).GetEnumerator();
}
	#endregion

	#region Public Properties
public PairControls Current 
{
	get
	{
		return (PairControls)(iEnbaseEnumerator.Current);
	}
}
	#endregion

	#region IEnumerator interface
object System.Collections.IEnumerator.Current 
{
	get
	{
		return(iEnbaseEnumerator.Current);
	}
}

public bool MoveNext()
{
	return iEnbaseEnumerator.MoveNext();
}

bool System.Collections.IEnumerator.MoveNext()
{
	return iEnbaseEnumerator.MoveNext();
}

/// <summary>
/// Reset enumerator base.
/// </summary>
public void Reset() 
{
	iEnbaseEnumerator.Reset();
}
/// <summary>
/// Reset enumerator base.
/// </summary>
void System.Collections.IEnumerator.Reset() 
{
	iEnbaseEnumerator.Reset();
}


#endregion
}
	}
}
