using System;
using System.Linq;
using System.Threading.Tasks;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Libraries;
using Xunit;

namespace Mileria.IndustrialCloud.Tests
{
    [Collection("cloud")]
    public class CloudServiceTests
    {
        private readonly CloudFixture cloud;

        public CloudServiceTests(CloudFixture cloud)
        {
            this.cloud = cloud;
        }

        [Fact]
        public async Task SignIn_ThenTenantsAreListedAndOnlyTheUsersOnesAuthorized()
        {
            Assert.Equal(CloudFixture.UserName, cloud.SignedInUser);
            Assert.Equal(CloudFixture.UserId.ToString(), ApplicationEnvironment.GetInstance().Authentication.UniqueId);

            var tenants = await IndustrialCloudStorageService.GetTenantsAsync();

            Assert.Equal(new[] { "Plant A", "Plant B" }, tenants.Tenants.Select(t => t.TenantName));
            Assert.True(await IndustrialCloudStorageService.AuthorizateTenant(CloudFixture.TenantA));
            Assert.False(await IndustrialCloudStorageService.AuthorizateTenant(CloudFixture.TenantB));
        }
    }
}
