/*
 * Checks both Paging models: the request raises Page 0 to 1, cuts PageSize 5000 to 1000 and skips
 * whole earlier pages, and the response rounds NumberOfPages up.
 */
using Xunit;
using Request = ValbeTra.Models.v1.Paging.RequestModels.Paging;
using Response = ValbeTra.Models.v1.Paging.ResponseModels.Paging;

namespace ValbeTra.Models.Tests
{
    public class PagingTests
    {
        [Fact]
        public void RequestPagingClampsPageAndSizeAndSkipsWholePages()
        {
            // Page 3 of 50 skips pages 1 and 2: (3 - 1) * 50 = 100.
            Assert.Equal(100, new Request { Page = 3, PageSize = 50 }.Skip);
            var clamped = new Request { Page = 0, PageSize = 5000 };
            Assert.Equal(1, clamped.Page);
            Assert.Equal(1000, clamped.PageSize);
            Assert.Equal(0, clamped.Skip);
        }

        [Fact]
        public void ResponsePagingRoundsPagesUp()
        {
            // 2001 / 1000 is 2.001, rounded up to 3 pages; 2000 divides evenly into 2.
            Assert.Equal(3, new Response { TotalCount = 2001, PageSize = 1000 }.NumberOfPages);
            Assert.Equal(2, new Response { TotalCount = 2000, PageSize = 1000 }.NumberOfPages);
        }
    }
}
