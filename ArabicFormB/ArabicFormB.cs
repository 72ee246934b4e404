using System.Collections.Generic;
using System;

namespace ArabicFormB
{
    public class ArabicFormB
    {
        /// <summary>
        /// Lookup tables keyed by UTF-16 code unit values. A zero in a forms array means that
        /// presentation form does not exist for the letter.
        /// </summary>
        private class ArabicChars {

            /// <summary>
            /// Each array is ordered isolated, initial, medial, final, and Convert indexes it by
            /// that order. Letters with only isolated and final forms (zeros at 1 and 2) never join
            /// to the following letter. Tatweel 1600 maps to itself and has no other forms.
            /// </summary>
            public static readonly SortedDictionary<UInt32, UInt32[]> Simple = new()
            {
                // https://www.unicode.org/charts/nameslist/n_0600.html
                // https://www.unicode.org/charts/nameslist/n_FB50.html
                // char, isolated, initial, medial, final
                { 1569, [65152, 0, 0, 0] },
                { 1570, [65153, 0, 0, 65154] },
                { 1571, [65155, 0, 0, 65156] },
                { 1572, [65157, 0, 0, 65158] },
                { 1573, [65159, 0, 0, 65160] },
                { 1574, [65161, 65163, 65164, 65162] },
                { 1575, [65165, 0, 0, 65166] },
                { 1576, [65167, 65169, 65170, 65168] },
                { 1577, [65171, 0, 0, 65172] },
                { 1578, [65173, 65175, 65176, 65174] },
                { 1579, [65177, 65179, 65180, 65178] },
                { 1580, [65181, 65183, 65184, 65182] },
                { 1581, [65185, 65187, 65188, 65186] },
                { 1582, [65189, 65191, 65192, 65190] },
                { 1583, [65193, 0, 0, 65194] },
                { 1584, [65195, 0, 0, 65196] },
                { 1585, [65197, 0, 0, 65198] },
                { 1586, [65199, 0, 0, 65200] },
                { 1587, [65201, 65203, 65204, 65202] },
                { 1588, [65205, 65207, 65208, 65206] },
                { 1589, [65209, 65211, 65212, 65210] },
                { 1590, [65213, 65215, 65216, 65214] },
                { 1591, [65217, 65219, 65220, 65218] },
                { 1592, [65221, 65223, 65224, 65222] },
                { 1593, [65225, 65227, 65228, 65226] },
                { 1594, [65229, 65231, 65232, 65230] },
                { 1600, [1600    , 0, 0, 0    ] },
                { 1601, [65233, 65235, 65236, 65234] },
                { 1602, [65237, 65239, 65240, 65238] },
                { 1603, [65241, 65243, 65244, 65242] },
                { 1604, [65245, 65247, 65248, 65246] },
                { 1605, [65249, 65251, 65252, 65250] },
                { 1606, [65253, 65255, 65256, 65254] },
                { 1607, [65257, 65259, 65260, 65258] },
                { 1608, [65261, 0, 0, 65262] },
                { 1609, [65263, 0, 0, 65264] }, // a.k.a. Alef Maksura
                { 1610, [65265, 65267, 65268, 65266] },

                { 1657, [64358, 64360, 64361, 64359] },
                { 1662, [64342, 64344, 64345, 64343] },
                { 1670, [64378, 64380, 64381, 64379] },
                { 1672, [64392, 0, 0, 64393]     },
                { 1681, [64396, 0, 0, 64397]     },
                { 1688, [64394, 0, 0, 64395]     },
                { 1705, [65241, 65243, 65244, 65242] },
                { 1711, [64402, 64404, 64405, 64403] },
                { 1722, [64414, 0, 0, 64415]     },
                { 1726, [64426, 64428, 64429, 64427] },
                { 1729, [64422, 64424, 64425, 64423] },
                { 1740, [64508, 64510, 64511, 64509] },
                { 1746, [64430, 0, 0, 64431]     },
            };

            // There are special ligatures for Lam-Alef in arabic.
            // https://www.unicode.org/charts/nameslist/n_FE70.html
            // 1604  0644   ARABIC LETTER LAM
            // 1570  0622   ARABIC LETTER ALEF WITH MADDA ABOVE
            // 1571  0623   ARABIC LETTER ALEF WITH HAMZA ABOVE
            // 1573  0625   ARABIC LETTER ALEF WITH HAMZA BELOW
            // 1575  0627   ARABIC LETTER ALEF
            // key combinations, and one of Isol/Final, Fina/Init, Init/Medi...
            public static readonly SortedDictionary<Tuple<UInt32, UInt32>, UInt32[]> Combined = new()
            {
                // 0644 0622 FEF6 FEF5 ARABIC LIGATURE LAM WITH ALEF WITH MADDA ABOVE ISOLATED FORM
                { new Tuple<UInt32, UInt32>(1604, 1570), [65269, 0, 0, 65270] },

                // 0644 0623 FEF8 FEF7 ARABIC LIGATURE LAM WITH ALEF WITH HAMZA ABOVE ISOLATED FORM
                { new Tuple<UInt32, UInt32>(1604, 1571), [65271, 0, 0, 65272] },

                // 0644 0625 FEFA FEF9 ARABIC LIGATURE LAM WITH ALEF WITH HAMZA BELOW ISOLATED FORM
                { new Tuple<UInt32, UInt32>(1604, 1573), [65273, 0, 0, 65274] },

                // 0644 0627 FEFC FEFB ARABIC LIGATURE LAM WITH ALEF ISOLATED FORM
                { new Tuple<UInt32, UInt32>(1604, 1575), [65275, 0, 0, 65276] },
            };

            // transparent diacritics, tatweel is "Diacritical Extended"
            // https://www.unicode.org/charts/nameslist/n_0600.html
            // transparent when positioned independently - so these are the informative characters that can be skipped
            // https://www.unicode.org/charts/nameslist/c_0750.html, https://www.unicode.org/charts/nameslist/c_0780.html
            public static readonly SortedSet<UInt32> Transparent = new()
            {
                1552, 1554, 1555, 1556, 1557,
                1611, 1612, 1613, 1614, 1615, 1616, 1617, 1618, 1619, 1620, 1621, 1622, 1623, 1624,
                1648,
                1750, 1751, 1752, 1753, 1754, 1755, 1756,
                1759, 1760, 1761, 1762, 1763, 1764,
                1767, 1768,
                1770, 1771, 1772, 1773,
            };
        }

        /// <summary>
        /// Replaces each tabled letter with its contextual presentation form. All other characters,
        /// diacritics included, are copied through unchanged, so marks keep their place after the
        /// reshaped letter.
        /// </summary>
        public static string Convert(string original)
        {
            // Null, empty and all-whitespace input is returned as is, so null in gives null out.
            if (String.IsNullOrWhiteSpace(original))
                return original;

            string converted = string.Empty;
            int i = 0;
            while (i < original.Length)
            {
                // process what's here

                char current = original[i];
                // A char is one UTF-16 code unit, so only BMP values can match the tables.
                UInt32 current_int = System.Convert.ToUInt32(current);
                UInt32 next_int, prev_int;
                int next_idx, prev_idx;

                if (!ArabicChars.Simple.Keys.Contains(current_int))
                {
                    // not a form char, just add and continue
                    converted += current;
                    i++;
                    continue;
                }

                // find previous chr, skipping transparant chars
                prev_idx = i - 1;
                prev_int = (prev_idx >= 0) ? System.Convert.ToUInt32(original[prev_idx]) : 0;
                // Diacritics between letters must not break joining, so the search for the
                // previous letter walks back over them. The index may end at -1.
                while (prev_idx >= 0 && ArabicChars.Transparent.Contains(prev_int))
                {
                    prev_idx--;
                    prev_int = (prev_idx >= 0) ? System.Convert.ToUInt32(original[prev_idx]) : 0;
                }

                // find following chr
                next_idx = i + 1;
                next_int = (next_idx < original.Length) ? System.Convert.ToUInt32(original[next_idx]) : 0;
                // Same skip forwards. The index may end at original.Length.
                while (next_idx < original.Length && ArabicChars.Transparent.Contains(next_int))
                {
                    next_idx++;
                    next_int = (next_idx < original.Length) ? System.Convert.ToUInt32(original[next_idx]) : 0;
                }

                UInt32[] prev_forms, next_forms;
                // The previous letter counts as a neighbour only if it is tabled and can join to
                // the next letter, meaning it has an initial or medial form, or is tatweel.
                // Otherwise prev_int is cleared to 0, which later means "no joining neighbour before".
                if (!(prev_idx >= 0 && ArabicChars.Simple.TryGetValue(prev_int, out prev_forms)) || (prev_forms[1] == 0 && prev_forms[2] == 0 && prev_int != 1600))
                    prev_int = 0;

                // The next letter counts only if it can accept a join from before, meaning it has
                // a medial or final form. Tatweel is exempted by value because its table row holds
                // only the isolated form. Letters shaped before it still join to it.
                if (!(next_idx < original.Length && ArabicChars.Simple.TryGetValue(next_int, out next_forms)) || (next_forms[2] == 0 && next_forms[3] == 0 && next_int != 1600))
                    next_int = 0;

                // check combined forms
                Tuple<UInt32, UInt32> combo = new(current_int, next_int);

                // The key is the current letter plus the next non-transparent letter after the
                // clearing above. Only lam followed by an alef variant matches.
                if (ArabicChars.Combined.Keys.Contains(combo))
                {
                    next_forms = ArabicChars.Combined[combo];
                    // A ligature takes its final form when the previous letter joins into it,
                    // otherwise its isolated form. Its initial and medial slots are zero and are
                    // never read.
                    converted += System.Convert.ToChar(prev_int != 0 ? next_forms[3] : next_forms[0]);
                    // Marks between lam and alef follow the ligature, and the alef is consumed.
                    converted += original.Substring(i + 1, next_idx - i - 1);
                    i = next_idx + 1;
                    continue;
                }

                // check single forms
                var forms = ArabicChars.Simple[current_int];
                // The branches are checked in order: final (joined from before, with nothing joinable
                // after or no medial form), medial (both sides), initial (only after). Any other case
                // falls back to isolated. For example, beh 1576 with joining letters on both sides
                // becomes 65170, reh 1585 after one becomes 65198. With no neighbours beh is 65167.
                if (prev_int != 0 && (next_int == 0 || forms[2] == 0) && forms[3] != 0)
                    converted += System.Convert.ToChar(forms[3]);
                else if (prev_int != 0 && next_int != 0 && forms[2] != 0)
                    converted += System.Convert.ToChar(forms[2]);
                else if (prev_int == 0 && next_int != 0 && forms[1] != 0)
                    converted += System.Convert.ToChar(forms[1]);
                else
                    converted += System.Convert.ToChar(forms[0]);

                i++;
            }

            return converted;
        }
    }
}
