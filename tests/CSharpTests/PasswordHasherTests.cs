/*
 * Checks, for each of four hash types, that a hashed password differs from its plain text,
 * validates against the same password, and is refused for a copy that differs only in the case of
 * its first letter.
 */
using RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security;
using RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.Enumerators;
using Xunit;

namespace CSharpTests
{
    public class PasswordHasherTests
    {
        [Theory]
        [InlineData((int)HashType.Rc4)]
        [InlineData((int)HashType.Md5)]
        [InlineData((int)HashType.Sha2)]
        [InlineData((int)HashType.Bcrypt)]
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
