// Stand-in for Visual Studio's web site project interop (namespace VsWebSite), which no package
// registry serves: the types that the parts test a project's or an item's Object against. The
// stand-in IDE's projects are never web sites, so no object implements them.
namespace VsWebSite
{
    public interface VSWebSite
    {
    }

    public interface VSWebProjectItem
    {
    }
}
