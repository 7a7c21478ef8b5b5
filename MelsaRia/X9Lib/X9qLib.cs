namespace MelsaRia.X9Lib
{
    public sealed partial class X9qLib : X9Lib, IX9qLib
    {
        /// <summary>
        /// AmpLib instance used by the TIFF convert and repair helpers; each X9qLib owns its own.
        /// </summary>
        private AmpLib.AmpLibAnyCpu oAmpLib = new AmpLib.AmpLibAnyCpu();

        /// <summary>
        /// The quality defaults are assigned by x9qInit.
        /// </summary>
        public X9qLib()
        {
            x9qInit();
        }
    }
}
