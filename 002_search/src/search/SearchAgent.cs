/*
 * Builds and queries a Lucene full-text index of albums, stored at the IndexPath app setting. With
 * the "-index" argument it fetches every album id from Facade.UserAlbum and loads each album and
 * its owner. It then writes one document per album into a freshly created index: a single
 * whitespace-separated Contents field plus a stored AlbumId. With no arguments it opens that index
 * and runs a console loop that parses queries against Contents and prints matches ten per page.
 * Both sides use WhitespaceAnalyzer, so terms match only as whole, case-sensitive tokens.
 */
using Common;
using Lucene.Net.Analysis;
using Lucene.Net.Analysis.Core;
using Lucene.Net.Documents;
using Lucene.Net.Index;
using Lucene.Net.QueryParsers.Classic;
using Lucene.Net.Search;
using Lucene.Net.Store;
using Lucene.Net.Util;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Text;

namespace Search
{
    class SearchAgent
    {
        /// <summary>
        /// Format used for every value in GetDoc; the trailing space separates values so
        /// WhitespaceAnalyzer splits them into distinct terms, and a null value adds only the
        /// space.
        /// </summary>
        private const string ITEM = "{0} ";
        /// <summary>
        /// Read once at type initialization; BeginSearch uses path and BeginIndex uses INDEX_DIR
        /// built from it, so both address the same index.
        /// </summary>
        private static string path = ConfigurationManager.AppSettings["IndexPath"];
        internal static readonly FileInfo INDEX_DIR = new FileInfo(path);

        private static void Main(string[] args)
        {
            // Any argument other than "-index" does nothing but wait for ENTER.
            if (args.Length == 0)
                BeginSearch();
            else
            {
                if (args[0] == "-index")
                    BeginIndex();
                Console.WriteLine("press ENTER to exit...");
                Console.ReadLine();
            }
        }

        private static void BeginSearch()
        {
            // The reader is opened once for the whole session, so it sees the index as it was when
            // searching began.
            IndexSearcher searcher = new IndexSearcher(DirectoryReader.Open(FSDirectory.Open(path)));
            Analyzer analyzer = new WhitespaceAnalyzer(LuceneVersion.LUCENE_48);
            // Unqualified terms go to Contents; the same analyzer as at index time keeps tokens
            // cased identically, so "Beijing" does not match "beijing".
            QueryParser parser = new QueryParser(LuceneVersion.LUCENE_48, "Contents", analyzer);

            while (true)
            {
                Console.WriteLine("Query:");
                string line = Console.ReadLine();

                // An empty line, or null at end of input, ends the loop and releases the reader.
                if (!String.IsNullOrEmpty(line))
                {
                    Query query;
                    try
                    {
                        query = parser.Parse(line);
                    }
                    catch (ParseException e)
                    {
                        // A malformed query is reported and the loop prompts again rather than
                        // exiting.
                        Console.Out.WriteLine(" caught a " + e.GetType() + "\n with message: " + e.Message);
                        continue;
                    }
                    Console.Out.WriteLine("Searching for: " + query.ToString());

                    // Requesting int.MaxValue hits collects every match at once; the paging below
                    // only limits what is printed.
                    ScoreDoc[] hits = searcher.Search(query, int.MaxValue).ScoreDocs;
                    Console.Out.WriteLine(hits.Length + " total matching documents");

                    const int HITS_PER_PAGE = 10;
                    // For 23 hits, start takes 0, 10 and 20, and end becomes 10, 20 and 23.
                    for (int start = 0; start < hits.Length; start += HITS_PER_PAGE)
                    {
                        int end = System.Math.Min(hits.Length, start + HITS_PER_PAGE);
                        for (int i = start; i < end; i++)
                        {
                            Document doc = searcher.Doc(hits[i].Doc);
                            string id = doc.Get("AlbumId");
                            // Documents written by IndexAlbums always carry AlbumId; the else
                            // branch covers documents without it.
                            if (id != null)
                            {
                                Console.WriteLine("相册编号:"+id);
                                string content = doc.Get("Contents");
                                if (content != null)
                                {
                                    Console.Out.WriteLine("   Content: " + content);
                                }
                            }
                            else
                            {
                                Console.Out.WriteLine((i + 1) + ". No aid for this document");
                            }
                        }

                        // Prompts only when hits remain past this page; any reply not starting
                        // with 'n' shows the next page.
                        if (hits.Length > end)
                        {
                            Console.Out.Write("more (y/n) ? ");
                            line = Console.ReadLine();
                            if (String.IsNullOrEmpty(line) || line[0] == 'n')
                            {
                                break;
                            }
                        }
                    }
                }
                else
                {
                    break;
                }
            }
            searcher.IndexReader.Dispose();
        }

        private static void BeginIndex()
        {
            DateTime start = DateTime.Now;
            try
            {
                // OpenMode.CREATE replaces any existing index at the path instead of appending to
                // it.
                IndexWriter writer = new IndexWriter(FSDirectory.Open(INDEX_DIR.FullName), new IndexWriterConfig(LuceneVersion.LUCENE_48, new WhitespaceAnalyzer(LuceneVersion.LUCENE_48)) { OpenMode = OpenMode.CREATE });
                Console.Out.WriteLine("Indexing to directory '" + INDEX_DIR + "'...");
                IndexAlbums(writer);
                Console.Out.WriteLine("Optimizing...");
                // Merges all segments into one before the writer is disposed.
                writer.ForceMerge(1);
                writer.Dispose();

                DateTime end = DateTime.Now;
                Console.Out.WriteLine((long)(end - start).TotalMilliseconds + " total milliseconds");
            }
            catch (IOException e)
            {
                Console.Out.WriteLine(" caught a " + e.GetType() + "\n with message: " + e.Message);
            }
        }
        internal static void IndexAlbums(IndexWriter writer)
        {
            // Each id costs separate album and owner lookups; an id whose album or owner comes
            // back null produces no document.
            List<int> list = Facade.UserAlbum.GetAllAlbumId();
            foreach (var item in list)
            {
                AlbumInfo album = Facade.UserAlbum.GetAlbumById(item);
                if (album == null) { continue; }
                Common.UserInfo user = Facade.UserAlbum.GetUserById(album.UserIdx);
                if (user == null) continue;
                writer.AddDocument(GetDoc(album, user));
                Console.WriteLine("write album:" + album.AlbumName);                
            }
        }
        /// <summary>
        /// All searchable text goes into one analyzed field, so a term matches any of these values;
        /// AlbumId is stored but not indexed, so it is returned with hits but cannot be searched.
        /// </summary>
        private static Document GetDoc(AlbumInfo album, UserInfo user)
        {
            Document doc = new Document();
            StringBuilder stb = new StringBuilder(2048);
            stb.AppendFormat(ITEM, album.AlbumName);
            if (album.Tags != null)
                foreach (string tag in album.Tags)
                    stb.AppendFormat(ITEM, tag);
            // The yyyyMMdd form yields one token, e.g. 19900315; other values containing spaces
            // become several terms.
            stb.AppendFormat(ITEM, user.Birthday.ToString("yyyyMMdd"));
            stb.AppendFormat(ITEM, user.BodyHeight);
            stb.AppendFormat(ITEM, user.BodyWeight);
            stb.AppendFormat(ITEM, user.ChestLine);
            stb.AppendFormat(ITEM, user.City);
            stb.AppendFormat(ITEM, user.Constellation);
            stb.AppendFormat(ITEM, user.HipLine);
            stb.AppendFormat(ITEM, user.HomeTown);
            stb.AppendFormat(ITEM, user.Job);
            stb.AppendFormat(ITEM, user.NickName);
            stb.AppendFormat(ITEM, user.OriginalUserId);
            stb.AppendFormat(ITEM, user.Province);
            stb.AppendFormat(ITEM, user.RealName);
            stb.AppendFormat(ITEM, user.SiteName);
            stb.AppendFormat(ITEM, user.WaistLine);

            doc.Add(new Field("AlbumId", album.AlbumId.ToString(), Field.Store.YES, Field.Index.NO));
            doc.Add(new Field("Contents", stb.ToString(), Field.Store.YES, Field.Index.ANALYZED));
            return doc;
        }
    }
}
