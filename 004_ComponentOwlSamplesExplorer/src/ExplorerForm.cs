using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;


using ComponentOwl.BetterThumbnailBrowser;
using ComponentOwl.Samples;


namespace ComponentOwl.SamplesExplorer {

    /// <summary>
    /// Lists the samples of every samples program as thumbnails, loads them through
    /// <see cref="SamplesLoadingProvider"/> and shows the chosen one.
    /// </summary>

    internal sealed class ExplorerForm : Form {

        /// <summary>
        /// The assemblies of the samples programs, each holding one form that carries
        /// <see cref="SamplesFormAttribute"/> and its sample controls.
        /// </summary>
        private static readonly string[]                        samplesAssemblyNames  =  {
            "ComponentOwl.BetterListView.Samples.CSharp",
            "ComponentOwl.BetterListView.Samples.VB",
        } ;

        private readonly BetterThumbnailBrowser.BetterThumbnailBrowser  thumbnailBrowser ;

        private readonly Panel                                  panelContent ;

        private readonly Panel                                  panelOptions ;

        /// <summary>
        /// The sample shown now, or null.
        /// </summary>
        private          SampleItem                             shownSample ;


        #region Class interface

        public ExplorerForm()
        {
            Text           =  "Samples Explorer" ;
            ClientSize     =  new Size( 1440, 800 ) ;
            StartPosition  =  FormStartPosition.CenterScreen ;

            thumbnailBrowser  =  new BetterThumbnailBrowser.BetterThumbnailBrowser { Dock = DockStyle.Left, Width = 3 * 128 + SystemInformation.VerticalScrollBarWidth } ;
            panelContent      =  new Panel { Dock = DockStyle.Fill, Padding = new Padding( 8 ) } ;
            panelOptions      =  new Panel { Dock = DockStyle.Right, Padding = new Padding( 8 ), Visible = false } ;

            Controls.Add( panelContent ) ;
            Controls.Add( panelOptions ) ;
            Controls.Add( thumbnailBrowser ) ;

            foreach ( string assemblyName in samplesAssemblyNames ) {
                string         language ;
                ComponentItem  componentItem  =  CreateComponentItem( Assembly.Load( assemblyName ), out language ) ;

                foreach ( SampleItem sampleItem in componentItem.Samples )
                    thumbnailBrowser.Items.Add( new BetterThumbnailBrowserItem { Text = sampleItem.Name + " (" + language + ")", Tag = sampleItem } ) ;
            }

            thumbnailBrowser.SelectedItemChanged  +=  (sender, e) => ShowSample( (SampleItem) thumbnailBrowser.SelectedItem.Tag ) ;

            new SamplesLoadingProvider( thumbnailBrowser ) ;
            thumbnailBrowser.StartLoading() ;
        }

        #endregion

        #region Private members

        /// <summary>
        /// Builds the component from the assembly's samples form attribute and one sample per sample
        /// control type, ordered like the galleries list them: by group, the empty group first, then by name.
        /// </summary>
        private static ComponentItem CreateComponentItem(Assembly assembly, out string language)
        {
            Type[]                formTypes      =  assembly.GetTypes() ;
            SamplesFormAttribute  formAttribute  =  formTypes
                .Select( type => (SamplesFormAttribute) Attribute.GetCustomAttribute( type, typeof(SamplesFormAttribute) ) )
                .Single( attribute => attribute != null ) ;

            List<SampleItem>  samples  =  formTypes
                .Where( type => typeof(ISampleControl).IsAssignableFrom( type ) && !type.IsAbstract )
                .Select( type => new { Type = type, Attribute = (SampleControlAttribute) Attribute.GetCustomAttribute( type, typeof(SampleControlAttribute) ) } )
                .Where( sample => sample.Attribute != null )
                .OrderBy( sample => sample.Attribute.Group, StringComparer.Ordinal )
                .ThenBy( sample => sample.Attribute.Name, StringComparer.Ordinal )
                .Select( sample => new SampleItem( sample.Attribute.Name, sample.Attribute.Group, sample.Attribute.Hint, sample.Attribute.Options, sample.Type ) )
                .ToList() ;

            language  =  formAttribute.Language ;

            return  new ComponentItem( formAttribute.Title, formAttribute.IsExpress, samples ) ;
        }

        /// <summary>
        /// Hosts the sample's content and options controls in place of the shown sample's. A sample
        /// whose control is not loaded yet is not shown.
        /// </summary>
        private void ShowSample(SampleItem sampleItem)
        {
            if ( sampleItem.SampleControl == null || sampleItem == shownSample )
                return ;

            if ( shownSample != null )
                shownSample.SampleControl.OnHidden() ;

            panelContent.Controls.Clear() ;
            panelOptions.Controls.Clear() ;

            ISampleControl  sampleControl  =  sampleItem.SampleControl ;

            Control  content  =  sampleControl.ContentControl ?? sampleControl.Component ;
            content.Dock  =  DockStyle.Fill ;
            panelContent.Controls.Add( content ) ;

            Control  options  =  sampleControl.OptionsControl ;
            panelOptions.Visible  =  options != null ;
            if ( options != null ) {
                panelOptions.Width  =  options.Width + panelOptions.Padding.Horizontal ;
                options.Dock  =  DockStyle.Fill ;
                panelOptions.Controls.Add( options ) ;
            }

            shownSample  =  sampleItem ;
            sampleControl.OnDisplayed() ;
        }

        #endregion

    }

}
