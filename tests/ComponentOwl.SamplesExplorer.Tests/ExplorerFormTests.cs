/*
 * Opens the explorer form and checks that its thumbnail browser lists exactly the types marked
 * with SampleControlAttribute in the C# and VB sample assemblies, then that each listed sample
 * gets one control of its own type. Exceptions on the UI thread are collected through
 * Application.ThreadException instead of ending the run, and the handler is removed in finally.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

using ComponentOwl.Samples;
using Xunit;

namespace ComponentOwl.SamplesExplorer.Tests {
    public sealed class ExplorerFormTests {
        private static readonly string[] SamplesAssemblyNames = {
            "ComponentOwl.BetterListView.Samples.CSharp",
            "ComponentOwl.BetterListView.Samples.VB",
        };

        [Fact]
        public void ListsEverySampleOfBothProgramsAndLoadsEachSampleControlOnce() {
            List<Exception> errors = new List<Exception>();
            ThreadExceptionEventHandler recordError = (sender, e) => errors.Add(e.Exception);
            Application.ThreadException += recordError;
            try {
                using (ExplorerForm form = new ExplorerForm()) {
                    form.Show();

                    BetterThumbnailBrowser.BetterThumbnailBrowser browser =
                        form.Controls.OfType<BetterThumbnailBrowser.BetterThumbnailBrowser>().Single();
                    // IsType fails unless every browser item's Tag is a SampleItem, so no other
                    // kind of entry can be listed.
                    List<SampleItem> samples = browser.Items.Select(item => Assert.IsType<SampleItem>(item.Tag)).ToList();

                    // Every sample type of each program is listed once, and nothing else.
                    Assembly[] assemblies = SamplesAssemblyNames.Select(Assembly.Load).ToArray();
                    foreach (Assembly assembly in assemblies) {
                        // Passing false to IsDefined leaves out types that only inherit the
                        // attribute.
                        string[] expected = assembly.GetTypes()
                            .Where(type => type.IsDefined(typeof(SampleControlAttribute), false))
                            .Select(type => type.FullName).OrderBy(name => name, StringComparer.Ordinal).ToArray();
                        // Both lists are sorted ordinally, so the comparison ignores the order in
                        // which the browser lists them.
                        string[] listed = samples.Select(sample => sample.SampleControlType)
                            .Where(type => type.Assembly == assembly)
                            .Select(type => type.FullName).OrderBy(name => name, StringComparer.Ordinal).ToArray();

                        // Guards against an assembly with no sample types, which would otherwise
                        // pass against an empty listing.
                        Assert.NotEmpty(expected);
                        Assert.Equal(expected, listed);
                    }
                    // Catches samples from any assembly other than the two checked above.
                    Assert.All(samples, sample => Assert.Contains(sample.SampleControlType.Assembly, assemblies));

                    // Loading runs off the UI thread and comes back onto it, so messages are pumped until every
                    // sample is loaded or has failed.
                    Stopwatch watch = Stopwatch.StartNew();
                    // Stops once every sample is either loaded or accounted for by an error, or
                    // after 120 seconds.
                    while (samples.Count(sample => sample.SampleControl != null) + errors.Count < samples.Count
                           && watch.Elapsed < TimeSpan.FromSeconds(120)) {
                        Application.DoEvents();
                        Thread.Sleep(10);
                    }

                    Assert.Empty(errors);
                    // IsType needs the exact listed type, not a subclass, and fails on a sample
                    // whose control is still null.
                    Assert.All(samples, sample => Assert.IsType(sample.SampleControlType, sample.SampleControl));

                    // Made once: further messages bring no new control, and no two samples share one.
                    ISampleControl[] loaded = samples.Select(sample => sample.SampleControl).ToArray();
                    // A further second of pumping gives any repeated load the chance to replace a
                    // control before the instances are compared.
                    watch.Restart();
                    while (watch.Elapsed < TimeSpan.FromSeconds(1)) {
                        Application.DoEvents();
                        Thread.Sleep(10);
                    }

                    for (int index = 0; index < samples.Count; index++)
                        Assert.Same(loaded[index], samples[index].SampleControl);
                    // Equal counts mean no control instance is shared by two samples.
                    Assert.Equal(loaded.Length, loaded.Distinct().Count());
                    Assert.Empty(errors);
                }
            }
            finally {
                // Removed in finally so the handler does not outlive this test even when an
                // assertion fails.
                Application.ThreadException -= recordError;
            }
        }
    }
}
