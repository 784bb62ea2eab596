using Xunit;
namespace BelreRio.Tests
{
    public class LinksTests
    {
        [Fact]
        public void CookieHelpGivesItsUrl()
        {
            Assert.StartsWith("https://", links.CookieHelp);
        }
    }
}
