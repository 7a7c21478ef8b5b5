namespace MelsaRia.Licensing
{
    /// <summary>
    /// Licensing methods
    /// </summary>
    internal interface IAmpLicensing
    {
        /// <summary>
        /// Gets License Availability status
        /// </summary>
        /// <param name="productCode">Product Code</param>
        /// <param name="availability">Availability</param>
        /// <param name="msg">Message</param>
        /// <returns>0 = Success, 1 = Error</returns>
        LicResult GetLicenseAvailability(LicProductCode productCode, out LicAvailability availability, out string msg);
    }

    /// <summary>
    /// License Availability
    /// </summary>
    public enum LicAvailability
    {
        /// <summary>
        /// Available
        /// </summary>
        Available = 0,
        /// <summary>
        /// AvailableWithWarning
        /// </summary>
        AvailableWithWarning = 1,
        /// <summary>
        /// NotAvailable
        /// </summary>
        NotAvailable = 2,
    }

    /// <summary>
    /// Result possibilities
    /// </summary>
    public enum LicResult
    {
        /// <summary>
        /// Success
        /// </summary>
        Success = 0,
        /// <summary>
        ///Error
        /// </summary>
        Error = 1,
    }

    /// <summary>
    /// Product SKU
    /// </summary>
    public enum LicProductCode
    {
        /// <summary>
        /// AmpLib = 101
        /// </summary>
        AmpLib = 101,
        /// <summary>
        /// Amplify = 101
        /// </summary>
        Amplify = 101,
        /// <summary>
        /// AmpLibOEM = 103
        /// </summary>
        AmpLibOEM = 103,
        /// <summary>
        /// Ax9Lib = 104
        /// </summary>
        Ax9Lib = 104,
        /// <summary>
        /// XipPrint = 105
        /// </summary>
        XipPrint = 105,
        /// <summary>
        /// LicenseServer = 107
        /// </summary>
        LicenseServer = 107,

        /// <summary>
        /// AmpSql = 108
        /// </summary>
        AmpSql = 108,

    }
}
