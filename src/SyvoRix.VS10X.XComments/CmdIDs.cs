namespace SyvoRix.VS10X.XComments
{
    static class CmdIDs
    {
        /// <summary>
        /// Further command IDs of this extension belong in the range that starts here.
        /// </summary>
        public const int cmdidCustomizeCommentsExtender = 0x0500;  // start of 0x500 allocated range for CommentsExtender
    };
}
