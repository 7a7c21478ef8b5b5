namespace MelsaRia.X9Lib
{
    /// <summary>
    /// Result of every library call. Success and Error are the engine's 0 and 1; the engine's own
    /// codes (23, 24, 87, 132, 138, 150-152, 156, 161, ...) pass through as they are, so the
    /// library's own codes start at 1000 where they cannot collide with them.
    /// </summary>
    public enum X9Result
    {
        Success = 0,
        Error = 1,
        ExceptionError = 1000,
        NotImplemented,
        NetFileAccessError,
        MissingAx9LibDLL,
        MissingDll,
        WorkingDirectoryNotSet,
        LicenseRequired,
        InputDataTooLong,
        ReturnReasonTooLong,
        ReturnReasonInvalid,
        AuxillaryFileNotSet,
        UseSource61InsteadOfDest61,
        UseSource68InsteadOfDest68,
        ItemNotFound,
    }

    /// <summary>Byte order of the record lengths (and of TIFF images).</summary>
    public enum X9ByteOrder
    {
        Unknown = 0,
        Intel = 1,
        Motorola = 2,
    }

    /// <summary>Character encoding of the record data.</summary>
    public enum X9CharType
    {
        Unknown = 0,
        Ebcdic = 1,
        Ascii = 2,
    }

    /// <summary>How images are written by the conversions.</summary>
    public enum X9TiffType
    {
        NoTiff = 0,
        SingleImageTiff = 1,
    }

    /// <summary>CSV or NSF output of a conversion.</summary>
    public enum X9CsvNsfType
    {
        NoCsvNoNsf = 0,
    }

    /// <summary>Format of record 68.</summary>
    public enum X9Record68Format
    {
        Default937 = 0,
    }

    /// <summary>
    /// Returned by the progress callback; the engine stops the operation when it gets Stop.
    /// </summary>
    public enum X9ProgressStatus
    {
        Go = 0,
        Stop = 1,
    }

    /// <summary>How credit items, images and amounts count in the control totals.</summary>
    public enum X9TotalingScheme
    {
        Default = 0,
    }

    /// <summary>Order of one MICR field in SortMicrFields.</summary>
    public enum X9SortOrder
    {
        None = 0,
        Ascending = 1,
        Descending = 2,
    }

    /// <summary>Mode of Verify937ToNsfBlob.</summary>
    public enum X9VerifyMode
    {
        Default = 0,
    }

    /// <summary>Correction a not-correctable list is made for.</summary>
    public enum X9CorrectType
    {
        Default = 0,
    }

    /// <summary>Kind of endorsement drawn by Endorse937.</summary>
    public enum X9EndorseType
    {
        Default = 0,
    }

    /// <summary>Progress notification for callers of the library.</summary>
    public delegate X9ProgressStatus X9ProgressDelegate(int totalItems, int currentItems, string description);
}
