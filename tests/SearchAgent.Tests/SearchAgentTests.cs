/*
 * Tests run the SearchAgent program end to end by loading its assembly, invoking its entry point
 * with redirected console streams, and checking the captured text. A static constructor writes
 * albums.xml into a temporary folder once. Each test then runs the program with "-index" to build
 * the index there. The query test follows this with a second run that feeds scripted query lines.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using Xunit;

namespace SearchAgent.Tests
{
    public class SearchAgentTests
    {
        // One folder for all tests: SearchAgent keeps its index path once it is loaded.
        private static readonly string Folder = Path.Combine(Path.GetTempPath(), "SearchAgentTests" + Guid.NewGuid().ToString("N"));

        static SearchAgentTests()
        {
            // Albums 1-12 of Xiaoyu in Hangzhou tagged "lake", album 13 of Laoli in Beijing tagged "wall",
            // album 14 tagged "lake" whose owner 9 is missing.
            var data = new StringBuilder("<AlbumData><Albums>");
            for (int id = 1; id <= 14; id++)
                data.AppendFormat("<AlbumInfo><AlbumId>{0}</AlbumId><AlbumName>Album{0}</AlbumName><Tags><Tag>{1}</Tag></Tags><UserIdx>{2}</UserIdx></AlbumInfo>",
                    id, id == 13 ? "wall" : "lake", id == 13 ? 2 : id == 14 ? 9 : 1);
            data.Append("</Albums><Users>");
            data.Append("<UserInfo><UserId>1</UserId><Birthday>1990-05-01</Birthday><City>Hangzhou</City><NickName>Xiaoyu</NickName></UserInfo>");
            data.Append("<UserInfo><UserId>2</UserId><Birthday>1985-11-20</Birthday><City>Beijing</City><NickName>Laoli</NickName></UserInfo>");
            data.Append("</Users></AlbumData>");
            Directory.CreateDirectory(Folder);
            File.WriteAllText(Path.Combine(Folder, "albums.xml"), data.ToString());
        }

        /// <summary>
        /// Sets the working directory so the program's relative paths resolve inside Folder. It
        /// restores the console streams in finally even if the program throws, but leaves the
        /// directory changed.
        /// </summary>
        private static string Run(string input, params string[] args)
        {
            TextReader oldIn = Console.In;
            TextWriter oldOut = Console.Out;
            var output = new StringWriter();
            Environment.CurrentDirectory = Folder;
            Console.SetIn(new StringReader(input));
            Console.SetOut(output);
            try
            {
                // The args array is wrapped in an object array so Main receives it as its single
                // string[] parameter. The target is null because the entry point is static.
                Assembly.Load("SearchAgent").EntryPoint.Invoke(null, new object[] { args });
            }
            finally
            {
                Console.SetIn(oldIn);
                Console.SetOut(oldOut);
            }
            return output.ToString();
        }

        private static int Count(string text, string part)
        {
            // Splitting yields one more piece than there are non-overlapping matches, so "a,b,c"
            // split on "," gives 3 pieces and a count of 2.
            return text.Split(new[] { part }, StringSplitOptions.None).Length - 1;
        }

        [Fact]
        public void IndexWritesEveryAlbumThatHasAnOwner()
        {
            // The single newline answers the final exit prompt.
            string output = Run("\n", "-index");

            for (int id = 1; id <= 13; id++)
                Assert.Contains("write album:Album" + id + Environment.NewLine, output);
            Assert.DoesNotContain("write album:Album14", output);
            Assert.Contains(" total milliseconds", output);
            Assert.EndsWith("press ENTER to exit..." + Environment.NewLine, output);
            Assert.True(Directory.GetFiles(Path.Combine(Folder, "index")).Any());
        }

        [Fact]
        public void QueryFindsTagCityAndNickNameAndPagesPastTen()
        {
            // Indexing here keeps this test independent of test order.
            Run("\n", "-index");

            // Scripted input: "lake" with "y" for the second page, an unbalanced quote that should
            // raise a ParseException, then three one-hit queries. An empty line ends the session,
            // so "never read" is left unread.
            string output = Run("lake\ny\n\"wall\nwall\nBeijing\nLaoli\n\nnever read\n");

            Assert.Contains("12 total matching documents", output);
            Assert.Equal(1, Count(output, "more (y/n) ?"));
            for (int id = 1; id <= 12; id++)
                Assert.Equal(1, Count(output, "相册编号:" + id + Environment.NewLine));
            Assert.Equal(3, Count(output, "1 total matching documents"));
            Assert.Equal(3, Count(output, "相册编号:13" + Environment.NewLine));
            Assert.Equal(1, Count(output, "caught a Lucene.Net.QueryParsers.Classic.ParseException"));
            // Six query prompts are expected, one before each of the six entered queries,
            // including the empty line.
            Assert.Equal(6, Count(output, "Query:"));
        }
    }
}
