/*
 * Contract for the AutoText service the package publishes: ShowTT and HideTT act on a given
 * IVsTextView, IsVisible reports its state, and OpenManagerAsked notifies subscribers.
 */
namespace SyvoRix.VS10X.CS10Support
{
	using System;

	using Microsoft.VisualStudio.TextManager.Interop;

	/// <summary>
	/// Automating extension point 5
	/// </summary>
	[System.Runtime.InteropServices.Guid("E4939609-5BEE-4B32-9814-ED8CCD45F5A9")]
	public interface IAutoTextTTControllerService
	{
		void ShowTT(IVsTextView vstextView, string text, bool useShiftTab);
		void HideTT(IVsTextView vstextView);
		bool IsVisible { get; }
		event EventHandler OpenManagerAsked; 
	}
}
