namespace Pririro
{
    /// <summary>
    /// Printer models the library tells apart. ECF_IF and FS345 speak the ICMS-85/01 protocol,
    /// every other model the ICMS-156/04 one.
    /// </summary>
    public enum ModeloImpressora
    {
        MP20FI, MP20FI2, MP_20_FI_II, MP2000FI, MP2032, MP2100, MP2100TH, MP3000, MP3000S, MP4000,
        MP4200, MP4200TH, MP6000, MP7000, MPMF, BemaFI2, Daruma, ECF, ECF_IF, Fiscal, FS345, FS_345,
        HDM, Pririro, PRIRIRO_DP20MI, PRIRIRO_MP2000TH, PRIRIRO_MP20MI, PRIRIRO_MP20MI_TH,
        ELGIN_IF7000, ELGIN_IF7000_TH, ELGIN_IF8000, SWEDA007SL, SWEDA026, SWEDA026_T, SWEDA106SL,
        Sweda, BP35, BP650, NCR7167, NCR7196, SP300, SP300S
    }
}
