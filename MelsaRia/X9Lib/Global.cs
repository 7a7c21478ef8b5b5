namespace MelsaRia.X9Lib
{
    #region Misc Definitions

    /// <summary>
    /// Success and Error equal the 0 and 1 used by the image assembly wrappers and LicResult, so
    /// result codes compare alike across them.
    /// </summary>
    internal static class Global
    {
        // maximum string length 
        public const int MaxPath = 304;
        // maximum data string size 
        public const int MaxData = 3072;
        // maximum account
        public const int MaxAccount = 20;
        // maximum sequence string
        public const int MaxSequence = 16;
        // maximum string size 
        public const int MaxString = 304;
        // Size 128 intermediate result buffer 
        public const int Max128 = 128;
        // license bits size
        public const int SizeLicenseBits = 32;
        // Aux On Us
        public const int MaxAuxOnUs = 16;
        // Success
        public const int Success = 0;
        // Error 
        public const int Error = 1;
    }

    #endregion
}
