/*
 * Sets the SQL select text, and in two cases the join text, on field rows of hr.dtCubeChamp, and
 * builds up the string iz, then passes both to claDataMeta_VB.Construire_SQL_Extraction_Cube. The
 * method jo calls js, assigns iz, and then works through three groups of field names. The first
 * group is a fixed set of single names. The second is each name in iq together with three names
 * derived from it. The third is numbered names with the suffixes 1 to 3. For each name that il
 * contains and that FindByFieldName finds, jo overwrites the row's HS_SQLSelect, and most groups
 * also append text to iz. All row edits and iz text are complete before the two build calls at the
 * end.
 */
namespace ReflexClient.DataLayer
{
    public partial class claDataCubeExtractor : claDataAccess4
    {
        /// <summary>
        /// Takes no arguments and returns nothing. It works only on fields shared with the rest of
        /// the class and on rows of hr.dtCubeChamp, which it changes in place.
        /// </summary>
        private void jo()
        {
            // This one variable is reused for every single-row lookup, and each FindByFieldName
            // result replaces the previous one. Every write is guarded by a null check, so a name
            // that is not in the table is skipped without error.
            global::ReflexClient.Common.dsCubeSchema.dtCubeChampRow fieldRow = null;
            global::ReflexClient.Common.dsCubeSchema.dtCubeChampRow listRow = null;
            global::ReflexClient.Common.dsCubeSchema.dtCubeChampRow mainRow = null;
            global::ReflexClient.Common.dsCubeSchema.dtCubeChampRow extendedListRow = null;
            global::ReflexClient.Common.dsCubeSchema.dtCubeChampRow extendedMainRow = null;
            // Each of these working strings is reassigned for every name in iq before it is read,
            // so the initial values never reach HS_SQLSelect or iz.
            string extendedFieldName = "";
            string listFieldName = "";
            string extendedListFieldName = "";
            string joinKey = "";
            string listAlias = "";
            string mainAlias = "";
            string listSelect = "";
            string joinPrefix = "";
            // js runs before iz is assigned on the next line, so whatever iz held on entry,
            // including anything js stored there, is replaced rather than extended.
            js();
            // This is the head of iz. Every later step in this method only appends to it.
            iz = global::c.ng("AJCWOGQQMK", 59259);
            // The next two checks are independent of each other and of the chain that follows.
            // Each name that matches gets both a select and a join, and these are the only places
            // in this method that set HS_SQLJoin.
            if (il.Contains(global::c.ng("ADONTEFIXSH", 63630)))
            {
                fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("ADONTEFIXSH", 63630));
                if (fieldRow != null)
                {
                    fieldRow.HS_SQLSelect = global::c.ng("DMPTVBWJOKDSMPXHQQWIWS", 58784);
                    fieldRow.HS_SQLJoin = global::c.ng("DQQDUQFXWFVIQWXXEYHQRQUHQYNIUSJE", 63073);
                }
            }
            if (il.Contains(global::c.ng("RZFDWAY", 59529)))
            {
                fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("RZFDWAY", 59529));
                if (fieldRow != null)
                {
                    fieldRow.HS_SQLSelect = global::c.ng("DMPETAPLNMGAKWYAVNQFQVMSDEA", 60501);
                    fieldRow.HS_SQLJoin = global::c.ng("YSKVYQLMYWTFNXRQYHXHBKYCSKVNYUIQU", 62660);
                }
            }
            // In this four-way chain, only the first name that il contains decides which text is
            // appended to iz, and only if that name's row is found. A later branch is taken only
            // when every earlier name in the chain is absent. In this branch the select embeds ih,
            // and the appended text differs from the text shared by the three later branches.
            if (il.Contains(global::c.ng("AGYZKAQRGNZKOAUDOQ", 61523)))
            {
                fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("AGYZKAQRGNZKOAUDOQ", 61523));
                if (fieldRow != null)
                {
                    fieldRow.HS_SQLSelect = global::c.ng("HHDYQOYHQESEY", 57952) + ih + global::c.ng("IJMFQOFCFXUQ", 59063);
                    iz+=global::c.ng("NCPOZCZFZNDFKOCYWAITGOLQSAZZSB", 62607);
                    // These nested checks run only when the row above was found, because they sit
                    // inside its null test. They update selects without appending anything further
                    // to iz.
                    if (il.Contains(global::c.ng("FZTNCVHYNGGHAVGWZTHTIK", 57729)))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("FZTNCVHYNGGHAVGWZTHTIK", 57729));
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = global::c.ng("OYGQABYDGZGCYEIHXPQDGWKSLRYFRTQXUHJHWTPJI", 62026);
                        }
                    }
                    if (il.Contains(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956)))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956));
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = global::c.ng("EYZKZOUFXWMDKLMQLEJIXPENTILHYBYXQ", 59540);
                        }
                    }
                    if (il.Contains(global::c.ng("HPSSIIKVBTSXAENBDBDUIIKAVNKJNGAY", 61377)))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("HPSSIIKVBTSXAENBDBDUIIKAVNKJNGAY", 61377));
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = global::c.ng("MZJIAQFZFMVHISVWEYOKMCYMFEKHIYH", 60352);
                        }
                    }
                }
            }
            else if (il.Contains(global::c.ng("FZTNCVHYNGGHAVGWZTHTIK", 57729)))
            {
                // This branch is reached when the first name in the chain is absent. It appends
                // the shared text once and then checks the last two names as nested updates.
                fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("FZTNCVHYNGGHAVGWZTHTIK", 57729));
                if (fieldRow != null)
                {
                    fieldRow.HS_SQLSelect = global::c.ng("OYGQABYDGZGCYEIHXPQDGWKSLRYFRTQXUHJHWTPJI", 62026);
                    iz += global::c.ng("KVVUMODUSDZ", 58074);
                    if (il.Contains(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956)))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956));
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = global::c.ng("EYZKZOUFXWMDKLMQLEJIXPENTILHYBYXQ", 59540);
                        }
                    }
                    if (il.Contains(global::c.ng("HPSSIIKVBTSXAENBDBDUIIKAVNKJNGAY", 61377)))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("HPSSIIKVBTSXAENBDBDUIIKAVNKJNGAY", 61377));
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = global::c.ng("MZJIAQFZFMVHISVWEYOKMCYMFEKHIYH", 60352);
                        }
                    }
                }
            }
            else if (il.Contains(global::c.ng("HPSSIIKVBTSXAENBDBDUIIKAVNKJNGAY", 61377)))
            {
                // Unlike in the two branches above, the follow-up check below sits outside the
                // null test. It therefore runs even when this row is missing from the table.
                fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("HPSSIIKVBTSXAENBDBDUIIKAVNKJNGAY", 61377));
                if (fieldRow != null)
                {
                    fieldRow.HS_SQLSelect = global::c.ng("MZJIAQFZFMVHISVWEYOKMCYMFEKHIYH", 60352);
                    iz += global::c.ng("KVVUMODUSDZ", 58074);
                }
                if (il.Contains(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956)))
                {
                    fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956));
                    if (fieldRow != null)
                    {
                        fieldRow.HS_SQLSelect = global::c.ng("EYZKZOUFXWMDKLMQLEJIXPENTILHYBYXQ", 59540);
                    }
                }
            }
            else if (il.Contains(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956)))
            {
                // This last branch is taken only when this name is the only one of the four that
                // il contains. It updates just this row and appends the shared text.
                fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("YWSKLIKZYQVTSGQRQJDJSUCTSVAKKFQYXOBRIPUQLEXBRQYTQXIDHKMIADJGAH", 59956));
                if (fieldRow != null)
                {
                    fieldRow.HS_SQLSelect = global::c.ng("EYZKZOUFXWMDKLMQLEJIXPENTILHYBYXQ", 59540);
                    iz += global::c.ng("KVVUMODUSDZ", 58074);
                }
            }
            // Each name in iq yields three more names. listFieldName and joinKey come from two
            // different Replace calls. The two extended names keep everything after the first four
            // characters, placed behind a common prefix; for a seven-character name, the extended
            // name is that prefix followed by the last three characters. If fieldName or
            // listFieldName is shorter than four characters, Substring throws
            // ArgumentOutOfRangeException. If a Replace finds nothing to replace, the derived name
            // equals fieldName.
            foreach (string fieldName in iq)
            {
                listFieldName = fieldName.Replace(global::c.ng("CHGOJTHQWQQMXK", 61811), global::c.ng("JOPLXQYXQDYLNAC", 61824));
                joinKey = fieldName.Replace(global::c.ng("VZXYGTYBUDMLGQV", 62379), global::c.ng("JOPLXQYABSGSTBQW", 63154));
                extendedFieldName = global::c.ng("AJCWOGQQMK", 59922) + fieldName.Substring(4);
                extendedListFieldName = global::c.ng("AJCWOGQQMK", 59922) + listFieldName.Substring(4);
                // Any one of the four names in il is enough to enter this block, but all four rows
                // must exist in hr.dtCubeChamp. If any of the four lookups returns null, neither
                // the rows nor iz change for this name.
                if (il.Contains(fieldName) || il.Contains(extendedFieldName) || il.Contains(listFieldName) || il.Contains(extendedListFieldName))
                {
                    mainRow = hr.dtCubeChamp.FindByFieldName(fieldName);
                    if (mainRow != null)
                    {
                        listRow = hr.dtCubeChamp.FindByFieldName(listFieldName);
                        if (listRow != null)
                        {
                            extendedMainRow = hr.dtCubeChamp.FindByFieldName(extendedFieldName);
                            if (extendedMainRow != null)
                            {
                                extendedListRow = hr.dtCubeChamp.FindByFieldName(extendedListFieldName);
                                if (extendedListRow != null)
                                {
                                    // Both aliases come from the rows' DisplayAlias. They are
                                    // reused in the select texts below and in the text appended to
                                    // iz.
                                    mainAlias = mainRow.DisplayAlias;
                                    listAlias = listRow.DisplayAlias;
                                    // joinPrefix places joinKey between two fixed pieces. It is
                                    // later joined directly onto listSelect inside the appended
                                    // text.
                                    joinPrefix = global::c.ng("BBDQHBQN", 63099) + joinKey + global::c.ng("OONPMCLIJ", 63171);
                                    // Chooses the list row's select source in this order:
                                    // List_SQLSelect when it is non-empty, then Cube_SQLSelect,
                                    // and otherwise JoinAlias followed by a fixed suffix. A null
                                    // value and an empty string are treated alike.
                                    if (!string.IsNullOrEmpty(listRow.List_SQLSelect))
                                    {
                                        listSelect = listRow.List_SQLSelect;
                                    }
                                    else if (!string.IsNullOrEmpty(listRow.Cube_SQLSelect))
                                    {
                                        listSelect = listRow.Cube_SQLSelect;
                                    }
                                    else
                                    {
                                        listSelect = listRow.JoinAlias + global::c.ng("KWKHHMSBQWPMD", 62095);
                                    }
                                    // Each of the four rows gets a new HS_SQLSelect only if il
                                    // contains that row's own name, even though all four rows had
                                    // to be found to get here. The main and list rows use
                                    // listAlias. The extended main row uses mainAlias and ih, and
                                    // the extended list row uses listAlias and ih.
                                    if (il.Contains(fieldName))
                                    {
                                        mainRow.HS_SQLSelect = global::c.ng("GXUUQRUZQLUOMDWJSLMEWYFVKRSZCVMRSQRKKGHJTONMN", 63638) + listAlias + global::c.ng("HYKWDZEAZHCSFAUZGXTXHGTQWFXGUBFPIBRBXNUE", 57838) + fieldName + global::c.ng("YUXPYYEZPUZSUWQKSBUSABYJZCMUNWUPKJBSB", 60575);
                                    }
                                    if (il.Contains(extendedFieldName))
                                    {
                                        extendedMainRow.HS_SQLSelect = global::c.ng("JRWOPUNUQLHWFKXSUBXVGJTKSWVHTSDDVTDOXE", 63638) + mainAlias + global::c.ng("BIILPUUSBPGQWRSNTPFJI", 60225) + ih + global::c.ng("HLWJBGKTSGIFQRWQYOXXNPXEQLFXYQVZFU", 57991) + extendedFieldName + global::c.ng("YUXPYYEZPUZSUWQKSBUSABYJZCMUNWXCNNX", 60575);
                                    }
                                    if (il.Contains(listFieldName))
                                    {
                                        listRow.HS_SQLSelect = global::c.ng("JRWOPUNUQLHWFKXSUBXVGJTKSWVHTSDDVTDOXE", 63638) + listAlias + global::c.ng("HJUAXLSUVSQBDBUSJGXFOA", 62939) + listFieldName + global::c.ng("YUXPYYEZPUZSOAGFT", 60575);
                                    }
                                    if (il.Contains(extendedListFieldName))
                                    {
                                        extendedListRow.HS_SQLSelect = global::c.ng("JRWOPUNUQLHWFKXSUBXVGJTKSWVHTSDDVTDOXE", 63638) + listAlias + global::c.ng("HMDSJGQRRPMBUHLZGSATAD", 61766) + ih + global::c.ng("HLWJBGKTSGIFQRWQYOXXNPXEQLFXYQVZFU", 57991) + extendedListFieldName + global::c.ng("YUXPYYEZPUZSUWQKSBUSABYJZCMUNWXCNNX", 60575);
                                    }
                                    // One clause is appended to iz for each iq name that reaches
                                    // this point. When il contains the main or extended main name,
                                    // the clause also carries mainAlias. When only list names are
                                    // present, it carries listAlias alone and has a different
                                    // ending.
                                    if (il.Contains(fieldName) || il.Contains(extendedFieldName))
                                    {
                                        iz = iz + global::c.ng("NCQPZSXWFHBBOBWTSOSHMGOHLSKCAEMYLFSLCCBGUOWGN", 57794) + listAlias + global::c.ng("ZYHNHCRZJGAFADRXIQVLBQFPXMSTYXYUJO", 59190) + joinPrefix + listSelect + global::c.ng("HLWJBGKTSGIFQRWQYOXXNPXEQLFXYQVZFU", 63305) + listAlias + global::c.ng("HYVBJWDCGCCMFUFXVITSQJFTDEABJWFEANISVOL", 58693) + mainAlias + global::c.ng("ZYHNHCRZJGAFADRXIQVLBQFPXMSTYXYUJO", 59190) + listAlias + global::c.ng("KJYSWTQMOOQSXQQYQO", 61735) + mainAlias + global::c.ng("SEFY", 60847);
                                    }
                                    else
                                    {
                                        iz = iz + global::c.ng("NCQPZSXWFHBBOBWTSOSHMGOHLSKCAEMYLFSLCCBGUOWGN", 57794) + listAlias + global::c.ng("ZYHNHCRZJGAFADRXIQVLBQFPXMSTYXYUJO", 59190) + joinPrefix + listSelect + global::c.ng("HLWJBGKTSGIFQRWQYOXXNPXEQLFXYQVZFU", 63305) + listAlias + global::c.ng("YPCKIJOFBMUNZWQJJWJNDKTBUANMDPBGJUPMMONJSEPDOND", 63357);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Handles three numbered groups, for index 1 to 3. Every name here is a fixed stem
            // with the index appended, so for index 2 each stem is tested with "2" on the end. The
            // first branch runs when il contains any of three of the five stems, and it then
            // checks all five. The else-if handles the other two stems when none of those three is
            // present.
            for (int index = 1; index <= 3; index++)
            {
                if (il.Contains(global::c.ng("USUWASMGAEEETGSBQSMGMKVUMFDOFHITHXQXAJLTF", 58354) + index.ToString()) || il.Contains(global::c.ng("XTYGDTSJSZETLGTEPYKJBFNKTDBRCQXBQAMIMJIZU", 63317) + index.ToString()) || il.Contains(global::c.ng("OPQSLINXZDSUQUPSYHGXFTGKIXPXTRKFZHNZSHHZJ", 60901) + index.ToString()))
                {
                    if (il.Contains(global::c.ng("UHFSPDMYRIQYEYADUOOTUHJYRTEIQBJJNPQAQOV", 63156) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("UHFSPDMYRIQYEYADUOOTUHJYRTEIQBJJNPQAQOV", 63156) + index.ToString());
                        if (fieldRow != null)
                        {
                            // The select text is a format string filled with index. Some of the
                            // formats below also receive ii as a second argument.
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("CCOZLCOEXIANKWRXSTKCWQDWQEIIKOHTTNPCOQOE", 63138), index);
                        }
                    }
                    if (il.Contains(global::c.ng("USUWASMGAEEETGSBQSMGMKVUMFDOFHITHXQXAJLTF", 58354) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("USUWASMGAEEETGSBQSMGMKVUMFDOFHITHXQXAJLTF", 58354) + index.ToString());
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("YBVJXSZJCSLMDJSFJUTZFTVQRSYMECTNQAFVDILGVTCQZYTXD", 59842), index, ii);
                        }
                    }
                    if (il.Contains(global::c.ng("XTYGDTSJSZETLGTEPYKJBFNKTDBRCQXBQAMIMJIZU", 63317) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("XTYGDTSJSZETLGTEPYKJBFNKTDBRCQXBQAMIMJIZU", 63317) + index.ToString());
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("WJKBIKQHWXMPINHABZWALKZYJPSWYAWU", 61862), index);
                        }
                    }
                    if (il.Contains(global::c.ng("AROMYDEOZBYZWCOGOLBESHWLDTCCEXHQESPYMYX", 60717) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("AROMYDEOZBYZWCOGOLBESHWLDTCCEXHQESPYMYX", 60717) + index.ToString());
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("SBGPYZCOLSMHHEEYXNODVSJPVSJG", 62188), index);
                        }
                    }
                    // Both appends happen whenever this branch is entered, whether or not any of
                    // the rows above was found. Each is formatted with the current index.
                    iz += string.Format(global::c.ng("JXXUMFSSLBCYLCTROESDWQZWNHIWIRCLKMAIQAORYLD", 59219), index);
                    iz += string.Format(global::c.ng("CZMMBRFCGDGIGUIWYPBACENEWOIVBWQRKPUHSWZBRWR", 62138), index);
                    if (il.Contains(global::c.ng("OPQSLINXZDSUQUPSYHGXFTGKIXPXTRKFZHNZSHHZJ", 60901) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("OPQSLINXZDSUQUPSYHGXFTGKIXPXTRKFZHNZSHHZJ", 60901) + index.ToString());
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("HMBEQZUQNYKJUNWWLKJDKMELDAXPPUMWRQCZRGGYSUF", 60529), index, ii);
                        }
                        // This text is appended whenever il contains this name, even if its row is
                        // missing, because it sits outside the null test.
                        iz += string.Format(global::c.ng("YRONZODCLCPZTTLAKRPRIZYRZJOTHUGZSDANSZWRWGNG", 63277), index);
                    }
                }
                else if (il.Contains(global::c.ng("UHFSPDMYRIQYEYADUOOTUHJYRTEIQBJJNPQAQOV", 63156) + index.ToString()) || il.Contains(global::c.ng("AROMYDEOZBYZWCOGOLBESHWLDTCCEXHQESPYMYX", 60717) + index.ToString()))
                {
                    // This branch is reached only when none of the three stems in the first
                    // condition is present for this index. The same two rows get the same formats
                    // as in the first branch.
                    if (il.Contains(global::c.ng("UHFSPDMYRIQYEYADUOOTUHJYRTEIQBJJNPQAQOV", 63156) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("UHFSPDMYRIQYEYADUOOTUHJYRTEIQBJJNPQAQOV", 63156) + index.ToString());
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("CCOZLCOEXIANKWRXSTKCWQDWQEIIKOHTTNPCOQOE", 63138), index);
                        }
                    }
                    if (il.Contains(global::c.ng("AROMYDEOZBYZWCOGOLBESHWLDTCCEXHQESPYMYX", 60717) + index.ToString()))
                    {
                        fieldRow = hr.dtCubeChamp.FindByFieldName(global::c.ng("AROMYDEOZBYZWCOGOLBESHWLDTCCEXHQESPYMYX", 60717) + index.ToString());
                        if (fieldRow != null)
                        {
                            fieldRow.HS_SQLSelect = string.Format(global::c.ng("SBGPYZCOLSMHHEEYXNODVSJPVSJG", 62188), index);
                        }
                    }
                    // Only the first of the two appends from the first branch is made here, so
                    // less text goes into iz for this index.
                    iz += string.Format(global::c.ng("JXXUMFSSLBCYLCTROESDWQZWNHIWIRCLKMAIQAORYLD", 59219), index);
                }
            }
            // Both build calls receive hr.dtCubeChamp, iz by reference, and il, along with an enum
            // value converted to int. Because iz is passed by ref, the second call receives iz as
            // the first call left it, so the order of the two calls decides which one sees the
            // other's changes.
            claDataMeta_VB.Construire_SQL_Extraction_Cube(hr.dtCubeChamp, ref iz, System.Convert.ToInt32(global::eSchemaTable.st_124_ParCrible), global::c.ng("LJKPUTK", 60959), il);
            claDataMeta_VB.Construire_SQL_Extraction_Cube(hr.dtCubeChamp, ref iz, System.Convert.ToInt32(global::eSchemaTable.st_05_ParTable), global::c.ng("JQKPI", 57861), il);
        }
    }
}
