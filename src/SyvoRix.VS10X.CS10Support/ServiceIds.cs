namespace SyvoRix.VS10X.CS10Support
{
	using System.Runtime.InteropServices;

	/// <summary>
	/// Service id under which CodeSMART10SupportPackage proffers the MarkerSpansControllerService.
	/// </summary>
	[Guid("A3F1C6D2-5E47-4B90-8C1D-2F6B7E9A0C34")]
	public interface SID_MarkerSpansControllerService
	{
	}

	/// <summary>
	/// Service id under which CodeSMART10SupportPackage proffers the AutoTextTTControllerService.
	/// </summary>
	[Guid("C7E28B14-9A3D-4F5E-B6C0-81D4F2A95E17")]
	public interface SID_AutoTextTTControllerService
	{
	}
}
