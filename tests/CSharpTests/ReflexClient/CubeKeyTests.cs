/*
 * Checks how vswCubeKey builds its labels and copies itself. Most keys come from a fresh
 * vswCubeHeader so that they belong to a group, and are then given a code and a text. The tests
 * cover splitting a text into branch segments, falling back to the code when the text is empty, a
 * key with no group, and Copy.
 */
using ReflexClient.Common;
using ReflexClient.Controles.Cube;
using Xunit;

namespace ReflexClient.Tests
{
    public class CubeKeyTests
    {
        // Clé du premier groupe d'un en-tête de niveau ordinaire (non calculé)
        private static vswCubeKey NewKey(string p_Code, string p_Text)
        {
            vswCubeKey l_Key = new vswCubeHeader(null).Group[0].Key;
            l_Key.Code = p_Code;
            l_Key.Text = p_Text;
            return l_Key;
        }

        [Fact]
        public void ASegmentOfALabelIsTheBranchAtItsIndexAndTheLastLevelTakesTheFollowingBranches()
        {
            // The text holds three branches separated by 'ç', and the spaces around France stay
            // part of its segment.
            vswCubeKey l_Key = NewKey("C1", "Europeç France çParis");

            Assert.Equal("Europe", l_Key.GetLabelSegment(eCubeTitleDisplay.Empty, false, "\n", 0, false));
            Assert.Equal(" France ", l_Key.GetLabelSegment(eCubeTitleDisplay.Empty, false, "\n", 1, false));
            // With the last flag true, segment 1 is joined to the later branch Paris by the
            // separator passed, here "\n".
            Assert.Equal(" France \nParis", l_Key.GetLabelSegment(eCubeTitleDisplay.Empty, false, "\n", 1, true));
            // Index 3 lies past the three branches (0 to 2) and yields an empty string.
            Assert.Equal("", l_Key.GetLabelSegment(eCubeTitleDisplay.Empty, false, "\n", 3, false));
        }

        [Fact]
        public void AKeyWithoutTextIsLabelledByItsCodeBracketedWhenFieldNamesAreShown()
        {
            vswCubeKey l_Key = NewKey("C1", "");

            Assert.Equal("C1", l_Key.GetLabel(eCubeTitleDisplay.Empty, false));
            Assert.Equal("[C1]", l_Key.GetLabel(eCubeTitleDisplay.Empty, true));
        }

        [Fact]
        public void AKeyWithoutGroupIsLabelledByItsText()
        {
            Assert.Equal("Montant", new vswCubeKey("M1", "Montant").GetLabel());
        }

        [Fact]
        public void ACopiedKeyTakesTheCodeTextAndGroupOfItsSource()
        {
            vswCubeKey l_Source = NewKey("C1", "Paris");
            vswCubeKey l_Copy = new vswCubeKey();

            l_Copy.Copy(l_Source);

            Assert.Equal("C1", l_Copy.Code);
            Assert.Equal("Paris", l_Copy.Text);
            // Assert.Same shows that the copy refers to the very same group object, not a
            // duplicate.
            Assert.Same(l_Source.Group, l_Copy.Group);
        }
    }
}
