namespace MelsaRia.X9Lib
{
    public sealed partial class X9qLib : X9Lib, IX9qLib
    {
        /// <summary>
        /// AmpLib instance used by the TIFF convert and repair helpers; each X9qLib owns its own.
        /// </summary>
        private AmpLib.AmpLibAnyCpu oAmpLib = new AmpLib.AmpLibAnyCpu();

        /// <summary>
        /// Quality defaults are not set here; x9qInit assigns them.
        /// </summary>
        public X9qLib()
        {
        }
    }
}
