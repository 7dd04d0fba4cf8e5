/*
 * Checks that each sorting engine orders Khmer strings as expected, both as plain arrays and as
 * rows of a 2D array sorted on one column, including the variants that write normalised text back.
 * Each rule test first sorts a word list and checks the order, then passes that list to
 * checkRowSorts, which reuses the same order to test row sorting.
 */
using TelviNix;
using Xunit;

public class SortingTests {
	const string KA = "\u1780", KAA = "\u1780\u17B6", KRO = "\u1780\u17D2\u179A", KHA = "\u1781";
	const string BAU = "\u1794\u17C5", PA = "\u1794\u17C9\u17B6";
	// KA, E, COENG RO and its normalised form
	const string RAW = "\u1780\u17C1\u17D2\u179A", NORMALISED = "\u1780\u17D2\u179A\u17C1";

	static void checkRowSorts(SortingEngine sorter, string[] sorted) {
		// Rows are seeded as sorted[2], sorted[0], sorted[1], so a correct sort leaves the first
		// column reading y, z, x.
		string[,] rows = { {"x", sorted[2]}, {"y", sorted[0]}, {"z", sorted[1]} };
		sorter.sortMultiDimensionArray(ref rows, 1, 3, 2);
		Assert.Equal(new[] {"y", "z", "x"}, new[] {rows[0, 0], rows[1, 0], rows[2, 0]});
		string[,] raw = { {"x", KHA}, {"y", RAW} };
		// RAW has the vowel before COENG RO; after sorting, that cell is rewritten to NORMALISED
		// and still sorts before KHA.
		sorter.sortMultiDimensionArrayWithNormalizedOutput(ref raw, 1, 2, 2);
		Assert.Equal(new[] {"y", NORMALISED, "x", KHA}, new[] {raw[0, 0], raw[0, 1], raw[1, 0], raw[1, 1]});
		string[] words = {KHA, RAW};
		sorter.sortWithNormalisedOutput(ref words);
		Assert.Equal(new[] {NORMALISED, KHA}, words);
	}

	[Fact]
	public void generalRuleWeighsASubscriptAsItsConsonant() {
		string[] words = {KHA, KAA, KRO, KA};
		new GeneralRule().sort(ref words);
		// KRO lands before KAA here, whereas chounnatRule puts KAA first.
		Assert.Equal(new[] {KA, KRO, KAA, KHA}, words);
		checkRowSorts(new GeneralRule(), words);
	}

	[Fact]
	public void chounnatRulePutsASubscriptAfterTheVowels() {
		string[] words = {KHA, KRO, KAA, KA, BAU, PA};
		new chounnatRule().sort(ref words);
		Assert.Equal(new[] {KA, KAA, KRO, KHA, PA, BAU}, words);
		checkRowSorts(new chounnatRule(), words);
	}

	[Fact]
	public void chounnatAndRuleTakesTheWordListFirst() {
		string[] words = {KHA, KRO, KAA, KA, BAU, PA};
		new ChounnatAndRule().sort(ref words);
		// Unlike chounnatRule, this engine orders BAU before PA.
		Assert.Equal(new[] {KA, KAA, KRO, KHA, BAU, PA}, words);
		checkRowSorts(new ChounnatAndRule(), words);
	}

	[Fact]
	public void numberSortingOrdersByValue() {
		string[] numbers = {"\u17E1\u17E0", "\u17E2", "\u17E1"};
		new NumberSorting().sort(ref numbers);
		// Ordering is by numeric value, so the two-digit ten follows two.
		Assert.Equal(new[] {"\u17E1", "\u17E2", "\u17E1\u17E0"}, numbers);
		string[,] rows = { {"x", "\u17E1\u17E0"}, {"y", "\u17E2"} };
		new NumberSorting().sortMultiDimensionArray(ref rows, 1, 2, 2);
		Assert.Equal(new[] {"y", "x"}, new[] {rows[0, 0], rows[1, 0]});
	}
}
