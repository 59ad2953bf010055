/*
 * Builds frequency tables over a dataset of numeric strings. Each public method walks the array,
 * turns every entry into a list through filtercom.stringToList or, in dmSorts, into single
 * characters, derives one or more values per entry, and counts how often each value occurs in a
 * Dictionary keyed by the value's string form. The pairwise methods take their position pairs from
 * makeUpRyLw, sized by the first entry's length. Sum, span and their combinations go through
 * countHz and countKd. lmhc merges two of the other tables by adding counts.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace filter.common
{
    /// <summary>
    /// The methods keep no state between calls: each one creates its own dictionary and filtercom.
    /// Every method reads val.Length, so val must not be null. An empty array returns an empty
    /// dictionary.
    /// </summary>
    class filtertool
    {
        private List<int[]> ryLm = new List<int[]>();

        public filtertool()
        {

        }

        /// <summary>
        /// 0-9出现次数
        /// </summary>
        /// <param name="val">数据集</param>
        public Dictionary<string, int> dmSorts(string[] val)
        {

            // Counts every character of every entry, so the totals across all keys equal the
            // combined length of all strings. For example, {"123","131"} gives "1":3, "2":1,
            // "3":2.
            Dictionary<string, int> dic = new Dictionary<string, int>(); ;
            if (val.Length != 0)
            {
                for (int i = 0; i < val.Length; i++)
                {
                    string tmp = val[i];
                    for (int j = 0; j < tmp.Length; j++)
                    {
                        // A one-character substring is the key, so any character, digits or not,
                        // gets counted.
                        string tmp1 = tmp.Substring(j, 1);
                        if (dic.ContainsKey(tmp1))
                        {
                            dic[tmp1] += 1;
                        }
                        else
                        {
                            dic.Add(tmp1, 1);
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 第几位出现次数
        /// </summary>
        /// <param name="val">数据集</param>
        /// <param name="w">位数</param>
        public Dictionary<string, int> dwSorts(string[] val, int w)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                for (int i = 0; i < val.Length; i++)
                {
                    // Here w is a 0-based index into each entry's list. Entries whose list is
                    // empty are skipped, but a list with at most w elements makes the indexer
                    // throw ArgumentOutOfRangeException.
                    List<string> tmp = fc.stringToList(val[i]);
                    if (tmp.Count > 0)
                    {
                        // For {"123","456"} and w = 1, this counts "2":1 and "5":1.
                        if (dic.ContainsKey(tmp[w]))
                        {
                            dic[tmp[w]] += 1;
                        }
                        else
                        {
                            dic.Add(tmp[w], 1);
                        }
                     }
                }
            }
            return dic;
        }

        /// <summary>
        /// 两码和值
        /// </summary>
        public Dictionary<string, int> lmhwSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                // The position pairs are built once, from the first entry's length. Every later
                // entry's list must therefore have at least that many elements, or the indexer
                // throws.
                List<int[]> ryLw = makeUpRyLw(val[0].Length);
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    if (tmp.Count > 0)
                    {
                        foreach (var item in ryLw)
                        {
                            // The pairs are 1-based, which is why 1 is subtracted. For "123", the
                            // pairs (1,2), (1,3) and (2,3) give sums 3, 4 and 5, so keys "3", "4"
                            // and "5" each gain one. Elements must parse as int, or int.Parse
                            // throws FormatException.
                            countTmp = (int.Parse(tmp[item[0] - 1]) + int.Parse(tmp[item[1] - 1])) % 10;
                            if (dic.ContainsKey(countTmp.ToString()))
                            {
                                dic[countTmp.ToString()] += 1;
                            }
                            else
                            {
                                dic.Add(countTmp.ToString(), 1);
                            }
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 两码积余
        /// </summary>
        public Dictionary<string, int> lmjwSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<int[]> ryLw = makeUpRyLw(val[0].Length);
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    if (tmp.Count > 0)
                    {
                        foreach (var item in ryLw)
                        {
                            // This is the same pairing as lmhwSorts, using the product's last
                            // digit. For "123", the products 2, 3 and 6 are counted. For "58", 40
                            // gives key "0".
                            countTmp = (int.Parse(tmp[item[0] - 1]) * int.Parse(tmp[item[1] - 1])) % 10;
                            if (dic.ContainsKey(countTmp.ToString()))
                            {
                                dic[countTmp.ToString()] += 1;
                            }
                            else
                            {
                                dic.Add(countTmp.ToString(), 1);
                            }
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 两码差值 3区别
        /// </summary>
        public Dictionary<string, int> rylmcSorts(string[] val, int t)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<int[]> ryLw = makeUpRyLw(val[0].Length);
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    // Empty strings are skipped. Unlike the sum and product versions, there is no
                    // Count check on the list, so a non-empty entry must still yield enough
                    // elements for every pair.
                    if (val[i] != "")
                    {
                        tmp.Clear();
                        tmp = fc.stringToList(val[i]);
                        if (t == 1)
                        {
                            // With t = 1, the list is sorted in string order first. Each pair then
                            // reads a lower-or-equal element before a higher-or-equal one,
                            // provided elements sort like their numeric values, as single digits
                            // do.
                            tmp.Sort();
                        }
                        foreach (var item in ryLw)
                        {
                            if (t == 1)
                            {
                                // For sorted "1","2","3", the pairs give 1+10-2 = 9, 1+10-3 = 8
                                // and 2+10-3 = 9. So "9" gains 2 and "8" gains 1. For sorted
                                // single digits, the result stays within 1 to 10.
                                countTmp = Math.Abs(int.Parse(tmp[item[0] - 1]) + 10 - int.Parse(tmp[item[1] - 1]));
                            }
                            else
                            {
                                // Any t other than 1 uses the plain absolute difference in
                                // original order. "123" gives 1, 2 and 1, so "1" gains 2 and "2"
                                // gains 1.
                                countTmp = Math.Abs(int.Parse(tmp[item[0] - 1]) - int.Parse(tmp[item[1] - 1]));
                            }
                            if (dic.ContainsKey(countTmp.ToString()))
                            {
                                dic[countTmp.ToString()] += 1;
                            }
                            else
                            {
                                dic.Add(countTmp.ToString(), 1);
                            }
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 两码连码
        /// </summary>
        public Dictionary<string, int> rylmSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<int[]> ryLw = makeUpRyLw(val[0].Length);
                List<string> tmp = new List<string>();
                string countTmp = "";
                for (int i = 0; i < val.Length; i++)
                {
                    if (val[i] != "")
                    {
                        tmp.Clear();
                        tmp = fc.stringToList(val[i]);
                        foreach (var item in ryLw)
                        {
                            // The key is the two elements joined as text, not added. "123" gives
                            // "12", "13" and "23", and "121" gives "12", "11" and "21".
                            countTmp = tmp[item[0] - 1] + tmp[item[1] - 1];
                            if (dic.ContainsKey(countTmp.ToString()))
                            {
                                dic[countTmp.ToString()] += 1;
                            }
                            else
                            {
                                dic.Add(countTmp.ToString(), 1);
                            }
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 两码和差成
        /// </summary>
        public Dictionary<string, int> lmhc(string[] val, int t)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            // Both source tables are computed from the same val. With t = 0 and {"123"}, lmhw is
            // {"3":1, "4":1, "5":1} and rylmc is {"1":2, "2":1}.
            Dictionary<string, int> lmhw = lmhwSorts(val);
            Dictionary<string, int> rylmc = rylmcSorts(val, t);
            if (lmhw.Count > 0)
            {
                foreach (var item in lmhw)
                {
                    if (!dic.ContainsKey(item.Key))
                    {
                        dic.Add(item.Key, item.Value);
                    }
                    else
                    {
                        // A key found in both tables gets the two counts added. For example, if
                        // sums give "9":1 and t = 1 differences give "9":2, the merged table holds
                        // "9":3.
                        dic[item.Key] += item.Value;
                    }
                }
            }
            if (rylmc.Count > 0)
            {
                foreach (var item in rylmc)
                {
                    if (!dic.ContainsKey(item.Key))
                    {
                        dic.Add(item.Key, item.Value);
                    }
                    else
                    {
                        dic[item.Key] += item.Value;
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 和尾形态
        /// </summary>
        /// <param name="val">数据集</param>
        public Dictionary<string, int> hwSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp = 0;
                string countTmpStr = "";
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    // The whole entry is summed and only the last digit is kept. For "456", the
                    // sum 15 becomes key "5". An empty list sums to 0 and is counted under "0",
                    // because this method has no Count check.
                    countTmp = countHz(tmp);
                    countTmpStr = (countTmp % 10).ToString();
                    if (dic.ContainsKey(countTmpStr))
                    {
                        dic[countTmpStr] += 1;
                    }
                    else
                    {
                        dic.Add(countTmpStr, 1);
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 跨度
        /// </summary>
        /// <param name="val">数据集</param>
        public Dictionary<string, int> kdSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    // countKd sorts the list it is given in place. Here that list belongs only to
                    // this loop pass, so nothing else sees the new order.
                    countTmp = countKd(tmp);
                    if (dic.ContainsKey(countTmp.ToString()))
                    {
                        dic[countTmp.ToString()] += 1;
                    }
                    else
                    {
                        dic.Add(countTmp.ToString(), 1);
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 和值跨度和
        /// </summary>
        /// <param name="val">数据集</param>
        public Dictionary<string, int> hkhSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    // The sum's last digit and the span are added, then reduced mod 10 again. For
                    // "392", the sum 14 gives 4, the sorted span is 9-2 = 7, and (4+7) % 10 = 1.
                    // countHz runs first, but the sum does not depend on order anyway.
                    countTmp = (countHz(tmp) % 10 + countKd(tmp)) % 10;
                    if (dic.ContainsKey(countTmp.ToString()))
                    {
                        dic[countTmp.ToString()] += 1;
                    }
                    else
                    {
                        dic.Add(countTmp.ToString(), 1);
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 和值跨度差
        /// </summary>
        /// <param name="val">数据集</param>
        public Dictionary<string, int> hkcSorts(string[] val)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    // No final mod 10 is taken here. The result is the absolute gap between the
                    // sum's last digit and the span. For "392", this is |4-7| = 3.
                    countTmp = Math.Abs(countHz(tmp) % 10 - countKd(tmp));
                    if (dic.ContainsKey(countTmp.ToString()))
                    {
                        dic[countTmp.ToString()] += 1;
                    }
                    else
                    {
                        dic.Add(countTmp.ToString(), 1);
                    }
                }
            }
            return dic;
        }


        /// <summary>
        /// 双码和值
        /// </summary>
        /// <param name="val">数据集</param>
        /// <param name="w1">位数</param>
        /// <param name="w2">位数2</param>
        public Dictionary<string, int> lmhSorts(string[] val, int w1, int w2)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    if (tmp.Count > 0)
                    {
                        // Unlike the pair methods driven by makeUpRyLw, w1 and w2 are 0-based list
                        // indexes. For "472" with w1 = 0 and w2 = 2, (4+2) % 10 = 6 is counted.
                        // Entries with an empty list are skipped.
                        countTmp = (int.Parse(tmp[w1]) + int.Parse(tmp[w2])) % 10;
                        if (dic.ContainsKey(countTmp.ToString()))
                        {
                            dic[countTmp.ToString()] += 1;
                        }
                        else
                        {
                            dic.Add(countTmp.ToString(), 1);
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 双码差值
        /// </summary>
        /// <param name="val">数据集</param>
        /// <param name="w1">位数</param>
        /// <param name="w2">位数2</param>
        public Dictionary<string, int> lmcSorts(string[] val, int w1, int w2)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    if (tmp.Count > 0)
                    {
                        // The result is an absolute difference, so order does not matter and the
                        // counted keys run from 0 upward. For "472" with indexes 0 and 2, this
                        // counts "2".
                        countTmp = Math.Abs(int.Parse(tmp[w1]) - int.Parse(tmp[w2]));
                        if (dic.ContainsKey(countTmp.ToString()))
                        {
                            dic[countTmp.ToString()] += 1;
                        }
                        else
                        {
                            dic.Add(countTmp.ToString(), 1);
                        }
                    }
                }
            }
            return dic;
        }


        /// <summary>
        /// 双码积余
        /// </summary>
        /// <param name="val">数据集</param>
        /// <param name="w1">位数</param>
        /// <param name="w2">位数2</param>
        public Dictionary<string, int> lmjSorts(string[] val, int w1, int w2)
        {

            Dictionary<string, int> dic = new Dictionary<string, int>();
            filtercom fc = new filtercom();
            if (val.Length != 0)
            {
                List<string> tmp = new List<string>();
                int countTmp = 0;
                for (int i = 0; i < val.Length; i++)
                {
                    tmp.Clear();
                    tmp = fc.stringToList(val[i]);
                    if (tmp.Count > 0)
                    {
                        // Only the product's last digit is kept. For "472" with indexes 0 and 2,
                        // 4*2 = 8 is counted. With 1 and 2, 7*2 = 14 gives "4".
                        countTmp = (int.Parse(tmp[w1]) * int.Parse(tmp[w2])) % 10;
                        if (dic.ContainsKey(countTmp.ToString()))
                        {
                            dic[countTmp.ToString()] += 1;
                        }
                        else
                        {
                            dic.Add(countTmp.ToString(), 1);
                        }
                    }
                }
            }
            return dic;
        }

        /// <summary>
        /// 通过翻倍得出位数组合
        /// </summary>
        /// <param name="n">翻倍</param>
        private List<int[]> makeUpRyLw(int n)
        {
            // Returns every 1-based position pair i < j up to n, in row order. That is n(n-1)/2
            // pairs: n = 3 gives [1,2], [1,3], [2,3]. n = 4 gives six pairs. n of 1 or less gives
            // an empty list, so the pair methods then count nothing.
            List<int[]> list = new List<int[]>();
            if (n > 0)
            {
                for (int i = 1; i < n; i++)
                {
                    for (int j = i + 1; j <= n; j++)
                    {
                        int[] ins = new int[2];
                        ins[0] = i;
                        ins[1] = j;
                        list.Add(ins);
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// 计算和值
        /// </summary>
        public int countHz(List<string> data)
        {
            int count = 0;
            if (data.Count() > 0)
            {
                foreach (string item in data)
                {
                    // Adds every element after parsing it as int, so a non-numeric element throws
                    // FormatException. For "3","9","2" the sum is 14, and an empty list gives 0.
                    count = count + int.Parse(item);
                }
            }
            return count;
        }

        /// <summary>
        /// 计算跨度
        /// </summary>
        public int countKd(List<string> data)
        {
            int count = 0;
            if (data.Count() > 0)
            {
                // Sorting happens in place, so the caller's list stays sorted after the call.
                // Taking the first and last elements as minimum and maximum relies on string order
                // matching numeric order, as it does for single digits.
                data.Sort();
                // For "3","9","2", sorted to "2","3","9", the span is 9-2 = 7. A single element
                // gives 0, and an empty list also returns 0.
                count = int.Parse(data[data.Count - 1]) - int.Parse(data[0]);
            }
            return count;
        }
    }
}
