namespace RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security
{
    /// <summary>
    /// IPasswordHasher defines the contract to be used
    /// when implementing the a user password hasher.
    /// </summary>
    public interface IPasswordHasher
    {
        #region Methods

        /// <summary>
        /// Creates the password hash.
        /// </summary>
        string HashPassword(int hashType, string password, int workFactor);

        /// <summary>
        /// Validates the password.
        /// </summary>
        bool ValidatePassword(int hashType, string testPassword, string hashedPassword);

        #endregion

    }
}
