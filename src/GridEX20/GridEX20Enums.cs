using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    /// <summary>
    /// Specifies how pictures are drawn in a picture cell.
    /// </summary>
    [Guid("4B682901-DF8A-4FB7-9533-072F94244C8E")]
    public enum jgexPictureDrawModeConstants
    {
        jgexTextOnly = 0,
        jgexPictureOnly = 1,
        jgexPictureAndText = 2,
    }

    /// <summary>
    /// Specifies the type of recordset.
    /// </summary>
    [Guid("444DFF2C-D307-4FE3-885A-2954B77F44A6")]
    public enum jgexRecordsetTypeConstants
    {
        /// <summary>
        /// Values are not contiguous: DAO snapshot is 4, skipping 3, which ADO static uses.
        /// </summary>
        jgexRSDAOTable = 1,
        jgexRSDAODynaset = 2,
        jgexRSDAOSnapshot = 4,
        /// <summary>
        /// DAO and ADO members share numeric values, so jgexRSADOKeyset equals jgexRSDAOTable (both
        /// 1); the value alone cannot tell which library the recordset type was meant for, and
        /// switch statements over this enum cannot use both as separate cases.
        /// </summary>
        jgexRSADOKeyset = 1,
        jgexRSADOStatic = 3,
    }

    /// <summary>
    /// Specifies the type of row.
    /// </summary>
    [Guid("5007C3DA-2E0F-4FC9-817A-6F53EC6D1EC2")]
    public enum jgexRowTypeConstants
    {
        jgexRowTypeRecord = 0,
        jgexRowTypeGroupHeader = 1,
        jgexRowTypeGroupFooter = 2,
    }

    /// <summary>
    /// Specifies if a selection is by cell or by row.
    /// </summary>
    [Guid("34995723-3C57-42F7-BD01-69938A790A0D")]
    public enum jgexSelectionStyleConstants
    {
        jgexEntireRow = 0,
        jgexSingleCell = 1,
    }

    /// <summary>
    /// Specifies the sorting order.
    /// </summary>
    [Guid("17ECA453-3A68-404D-B04F-66CACA22FC51")]
    public enum jgexSortOrderConstants
    {
        /// <summary>
        /// Ascending is 1 and descending -1 with none as 0, so the sign gives the direction;
        /// negating a value reverses the order and leaves none unchanged.
        /// </summary>
        jgexSortAscending = 1,
        jgexSortNone = 0,
        jgexSortDescending = -1,
    }

    /// <summary>
    /// Specifies the sorting type.
    /// </summary>
    [Guid("904E329B-54A5-4A55-85C1-BCC329D7869F")]
    public enum jgexSortTypeConstants
    {
        /// <summary>
        /// Numbering starts at 1, so a default (zero) value of this enum matches no named sort
        /// type.
        /// </summary>
        jgexSortTypeString = 1,
        jgexSortTypeNumeric = 2,
        jgexSortTypeDate = 3,
        jgexSortTypeDateTime = 4,
        jgexSortTypeTime = 5,
    }

    /// <summary>
    /// Specifies the behavior of the Tab key.
    /// </summary>
    [Guid("2AC481C8-D146-4684-A058-0946CE591AE4")]
    public enum jgexTabKeyBehaviorConstants
    {
        jgexColumnNavigation = 0,
        jgexControlNavigation = 1,
    }

    /// <summary>
    /// Specifies vertical picture alignment.
    /// </summary>
    [Guid("A84F14CB-4614-4755-8448-6CF0361C574E")]
    public enum jgexVertPictureAlignmentConstants
    {
        jgexVPATop = 0,
        jgexVPACenter = 1,
        jgexVPABottom = 2,
        /// <summary>
        /// Values 3 and 4 align the picture relative to the text rather than the cell.
        /// </summary>
        jgexVPATopOfText = 3,
        jgexVPABottomOfText = 4,
    }

    /// <summary>
    /// Specifies the view displayed.
    /// </summary>
    [Guid("5E5A6227-E2F2-467B-B4BE-CE2332813FAE")]
    public enum jgexViewConstants
    {
        jgexTable = 0,
        jgexCard = 1,
    }

    /// <summary>
    /// Specifies the zoom level.
    /// </summary>
    [Guid("0A6EFC39-B5D9-4432-9CD2-38F9AC5DACF2")]
    public enum jgexZoomConstants
    {
        jgexZoomCurrentSize = 0,
        jgexZoomOnePage = 1,
        jgexZoomTwoPages = 2,
    }
}
