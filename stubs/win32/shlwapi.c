/* Stand-in for Windows' shlwapi: PathIsNetworkPathA, whether a path names a network share
   (\\server\share or //server/share). Mapped network drive letters don't exist here. */
int PathIsNetworkPathA(const char *path)
{
    if (!path)
        return 0;
    return (path[0] == '\\' || path[0] == '/') && path[1] == path[0];
}
