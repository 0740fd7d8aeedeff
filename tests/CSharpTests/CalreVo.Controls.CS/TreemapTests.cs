/*
 * Checks the layout of VSTreemap. BuildNodes turns the items into nodes, and BuildSlices then
 * turns those nodes into rectangles in Slices. The tests check those rectangles against MapBounds
 * and against the hierarchy they came from.
 */
using System.Collections.Generic;
using System.Linq;
using CalreVo.Controls;
using Xunit;

namespace ReflexClient.Tests
{
    public class TreemapTests
    {
        [Fact]
        public void SlicesAreProportionalToTheirItemsAndInsideTheMap()
        {
            var map = new VSTreemap { Width = 400, Height = 300 };
            map.Levels.Add(new VSTreemapLevel());
            // The values add up to 100, so value / 100 is the share of the map area each slice
            // should cover. For example, A at 50 must take between 0.48 and 0.52 of the area.
            var values = new Dictionary<string, decimal> { { "A", 50 }, { "B", 25 }, { "C", 15 }, { "D", 10 } };
            var items = values.Select(v => new VSTreemapItem(0) { Code = v.Key, Label = v.Key, Value = v.Value }).ToList();

            map.BuildNodes(items);
            map.BuildSlices();

            Assert.Equal(4, map.Slices.Count);
            double mapArea = map.MapBounds.Width * (double)map.MapBounds.Height;
            foreach (var slice in map.Slices)
            {
                Assert.True(map.MapBounds.Contains(slice.Rect), slice.Label + " lies outside the map");
                double share = slice.Rect.Width * (double)slice.Rect.Height / mapArea;
                Assert.InRange(share, (double)values[slice.Node.Item.Code] / 100 - 0.02, (double)values[slice.Node.Item.Code] / 100 + 0.02);
            }
        }

        [Fact]
        public void AGroupWhoseItemsAreAllZeroIsLaidOutBesideTheOthers()
        {
            var map = new VSTreemap { Width = 400, Height = 300 };
            for (int i = 0; i < 4; i++)
                map.Levels.Add(new VSTreemapLevel());
            VSTreemapItem Item(int level, string code, decimal value, params VSTreemapItem[] subItems)
            {
                var item = new VSTreemapItem(level) { Code = code, Label = code, Value = value };
                item.SubItems.AddRange(subItems);
                return item;
            }
            // Region > country > empty and sold-out product groups > products
            var region = Item(0, "Nord", 0, Item(1, "France", 0,
                Item(2, "Vide", 0, Item(3, "V1", 0), Item(3, "V2", 0)),
                Item(2, "Vendu", 0, Item(3, "P1", 5))));

            // Only P1 has a non-zero value, and every item in the Vide group is zero. So the
            // assertion requires the empty group not to keep the product of its sibling group out
            // of the slices.
            map.BuildNodes(new List<VSTreemapItem> { region });
            map.BuildSlices();

            Assert.Contains(map.Slices, s => s.Node.Item?.Code == "P1");
        }
    }
}
