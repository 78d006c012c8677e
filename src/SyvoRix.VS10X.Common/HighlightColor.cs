/*
 * Integer-backed highlight choices: None is zero, eight colors follow, then three values named for
 * navigation and code-map uses.
 */
namespace SyvoRix.VS10X.Common {
    public enum HighlightColor
    {
       None = 0,
       Yellow = 1,   
       Green = 2, 
       Cyan = 3,
       Magenta = 4,
       Red = 5,
       Blue = 6,
       Purple = 7,
       Gray = 8,
       ForNavigate = 9,
       CodeMapFavorite = 10,
       CodeMapHistory = 11
    };
}
