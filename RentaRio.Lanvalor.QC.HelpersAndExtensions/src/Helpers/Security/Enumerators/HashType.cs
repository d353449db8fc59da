namespace RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.Enumerators
{
    /// <summary>
    /// Hash types.
    /// </summary>
    public enum HashType
    {
        /// <remarks>
        /// System.Obsolete("not recommend due to security weakness", false)
        /// </remarks>
        Rc4 = 0,

        /// <remarks>
        /// System.Obsolete("not recommend due to security weakness", false)
        /// </remarks>
        Md5 = 1,

        /// <remarks>
        /// More secure for SHA2.
        /// </remarks>
        Sha2 = 2,

        /// <summary>
        /// Better than SHA2 for modern hardware and computational power resources.
        /// </summary>
        Bcrypt = 3
    }
}
