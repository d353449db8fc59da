using RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security;
using Xunit;

namespace CSharpTests
{
    public class PasswordHasherTests
    {
        [Theory]
        [InlineData(0)] // Rc4
        [InlineData(1)] // Md5
        [InlineData(2)] // Sha2
        [InlineData(3)] // Bcrypt
        public void HashedPasswordValidatesAndWrongPasswordIsRefused(int hashType)
        {
            var hasher = new PasswordHasher();

            var hash = hasher.HashPassword(hashType, "Quality#2026", 4);

            Assert.NotEqual("Quality#2026", hash);
            Assert.True(hasher.ValidatePassword(hashType, "Quality#2026", hash));
            Assert.False(hasher.ValidatePassword(hashType, "quality#2026", hash));
        }
    }
}
