using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Text;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// Holds the elements of one file; Read, Write and ConvertToBitmap report errors in a list and
    /// do not throw them.
    /// </summary>
    public class LDFile
    {
        #region Properties
        /// <summary>
        /// The full path to this LD file. Readonly. Will be empty until Read() or Write() have been called.
        /// </summary>
        public string LDFilePath { get { return ldFilePath == null ? "" : ldFilePath; } }

        /// <summary>
        /// The just the filename of the file
        /// </summary>
        public string LDFilename { get { return ldFilename == null ? "" : ldFilename; } }

        /// <summary>
        /// Checks the LD Filename for a ~ character to see if this LDFile is landscape or not
        /// </summary>
        public bool IsLandscape { get { return LDFilename.Contains("~"); } }

        /// <summary>
        /// The Factory used to create ILDElements
        /// </summary>
        public ILDElementFactory LDFactory { get; set; } = new LDElementFactory();

        /// <summary>
        /// The list of LD Elements.
        /// </summary>
        public List<ILDElement> LDElements { get { return this.ldElements; } }

        /// <summary>
        /// The list of exceptions caught in reading / writing this file
        /// </summary>
        public List<LDException> LDExceptions { get { return this.ldExceptions; } }
        #endregion

        #region Instance Members
        /// <summary>
        /// The full path to this LD file. Readonly.
        /// </summary>
        private string ldFilePath = "";

        /// <summary>
        /// The just the filename of the file
        /// </summary>
        private string ldFilename = "";

        /// <summary>
        /// The list of LD Elements.
        /// </summary>
        private List<ILDElement> ldElements = new List<ILDElement>();

        /// <summary>
        /// The list of exceptions caught in reading / writing this file
        /// </summary>
        private List<LDException> ldExceptions = new List<LDException>();
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes an empty LDFile.
        /// </summary>
        public LDFile()
        {
        }
        #endregion

        /// <summary>
        /// Initializes the LD Elements from an LD file.
        /// </summary>
        /// <returns>Any exceptions thrown in the read</returns>
        /// <param name="path">Path of the File to use.</param>
        public List<LDException> Read(string path)
        {
            // Clear all historic information
            this.ldExceptions.Clear();

            // Path Validation
            if (String.IsNullOrEmpty(path))
            {
                // Read clears the exceptions but not the elements, so reading twice appends to the
                // elements already loaded.
                this.ldExceptions.Add(LDException.InvalidFilePath.Invoke("read", (path == null ? "null" : "empty")));
                return ldExceptions;
            }
            try
            {
                // GetFullPath throws on an invalid path; this is reported as a pathing error.
                ldFilePath = Path.GetFullPath(path);
                ldFilename = Path.GetFileName(path);
            } catch (Exception e)
            {
                this.ldExceptions.Add(LDException.ProcessingError.Invoke("pathing", path, e));
                return ldExceptions;
            }
            
            // Read file
            string[] lines = null;
            
            try
            {
                // Encoding.Default is the system ANSI code page, and Write uses the same encoding,
                // so a file read and written on one machine keeps its characters.
                lines = File.ReadAllLines(this.ldFilePath, Encoding.Default);
            }
            catch (Exception e)
            {
                this.ldExceptions.Add(LDException.ProcessingError.Invoke("ReadAllLine()", path, e));
                return ldExceptions;
            }

            // process the file, line by line
            for (int i = 0; i < lines.Length; i++)
            {
                string item = lines[i];
                int index = i + 1;

                // Skips blank lines, a lone Ctrl-Z end-of-file marker, and lines starting with F
                // or B, which are not read or written back.
                if (item.Length == 0 || item.Equals("\x1A") || item[0] == 'F' || item[0] == 'B')
                {
                    // Not meaningful ;
                    continue;
                }
                
                try
                {
                    this.ldElements.Add(this.LDFactory.GetLDElement(item));
                }
                catch (LDException e)
                {
                    // The line number counts from 1 and includes skipped lines, so it matches the
                    // file's own line numbers.
                    e.LineInFile = index;
                    this.ldExceptions.Add(e);
                }
            }
            
            return ldExceptions;
        }

        /// <summary>
        /// Writes the current ldFile to path given. If path is null or empty, it writes to the already-set ldFilePath.
        /// </summary>
        /// <returns>Any exceptions thrown in the write</returns>
        /// <param name="path">Path of the File to use. </param>
        public List<LDException> Write(string path = "")
        {
            // Clear all historic information
            this.ldExceptions.Clear();

            // Path Validation
            if (String.IsNullOrEmpty(path)) 
            {
                // With no path given, the last path read or written is used.
                if (String.IsNullOrEmpty(this.ldFilePath))
                {
                    this.ldExceptions.Add(LDException.InvalidFilePath.Invoke("write", "empty"));
                    return ldExceptions;
                }
                // just going to write to what we already have set..
            }
            else 
            {
                try
                {
                    ldFilePath = Path.GetFullPath(path);
                    ldFilename = Path.GetFileName(path);
                }
                catch (Exception e)
                {
                    this.ldExceptions.Add(LDException.ProcessingError.Invoke("pathing", path, e));
                    return ldExceptions;
                }
            }
            
            // write LD File
            try
            {
                // Overwrites the file and writes one line for each element in list order.
                using (StreamWriter sw = new StreamWriter(ldFilePath, false, Encoding.Default))
                {
                    ldElements.ForEach((ILDElement elem) => sw.WriteLine(elem.ToLDString()));
                }
            }
            catch (Exception e)
            {
                this.ldExceptions.Add(LDException.ProcessingError.Invoke("stream writing", path, e));
            }

            return ldExceptions;
        }

        /// <summary>
        /// Renders the LD elements to a bitmap file at 300 dpi on a letter size page.
        /// If path is null or empty, the bitmap is written next to the LD file.
        /// </summary>
        /// <returns>Any exceptions thrown in the conversion</returns>
        /// <param name="path">Path of the File to use. </param>
        public List<LDException> ConvertToBitmap(string path = "")
        {
            // margins and sizing constants
            int width = 2550;
            // Letter size at 300 dpi: 8.5 x 11 inches is 2550 x 3300 pixels.
            int height = 3300;

            string bmpPath = null;

            // Clear all historic information
            this.ldExceptions.Clear();

            // Path Validation
            if (String.IsNullOrEmpty(path))
            {
                if ("".Equals(LDFilePath))
                {
                    this.ldExceptions.Add(LDException.InvalidFilePath.Invoke("bitmap", "empty"));
                    return ldExceptions;
                }
                // With no path given, the bitmap goes next to the LD file, for example "a.ld.bmp".
                bmpPath = LDFilePath + ".bmp";
            }
            else
            { 
                try
                {
                    bmpPath = Path.GetFullPath(path);
                }
                catch (Exception e)
                {
                    this.ldExceptions.Add(LDException.ProcessingError.Invoke("pathing", path, e));
                    return ldExceptions;
                }

                // Add .bmp file extension
                if (!bmpPath.EndsWith(".bmp", StringComparison.InvariantCultureIgnoreCase))
                {
                    bmpPath += ".bmp";
                }
            }
            // Handle landscape
            if (this.IsLandscape)
            {
                // Landscape
                width = 3300;
                // Landscape swaps the page width and height.
                height = 2550;
            }
            
            // Draw to graphics and write to bitmap
            try
            {
                using (Bitmap imageTemplate = new Bitmap(width, height))
                using (Graphics g = Graphics.FromImage(imageTemplate))
                {
                    using (SolidBrush whiteBrush = new SolidBrush(Color.Empty))
                    {
                        whiteBrush.Color = Color.White;
                        g.FillRectangle(whiteBrush, 0, 0, width, height);
                    }

                    // Instead of changing the graphics object im passing, i just
                    // wrap everything to temporarily modify it for a good final image..
                    this.ldExceptions.AddRange(Render(g));
                    // The format is chosen from the extension; ".bmp" is always ensured above.
                    imageTemplate.Save(bmpPath);
                }
            }
            catch (Exception e)
            {
                this.ldExceptions.Add(LDException.ProcessingError.Invoke("rendering bitmap", bmpPath, e));
            }
            return ldExceptions;
        }

        /// <summary>
        /// Handles rendering every LD element in this file
        /// </summary>
        /// <param name="g">The graphics to use to render this LD</param>
        /// <returns>A list of LD exceptions that occurred</returns>
        List<LDException> Render(Graphics g)
        {
            List<LDException> exceptions = new List<LDException>();

            // Save the graphic state
            GraphicsState state = g.Save();

            // Apply the rendering standards
            g.InterpolationMode = InterpolationMode.NearestNeighbor;
            g.PixelOffsetMode = PixelOffsetMode.Half;
            g.SmoothingMode = SmoothingMode.None;

            SolidBrush blackBrush = new SolidBrush(Color.Empty);
            blackBrush.Color = Color.Black;
            // The cast to LDElement throws for an ILDElement that is not an LDElement; that
            // exception escapes the per-element handlers and is caught by the caller.
            foreach (LDElement be in this.LDElements)
            {
                try
                {
                    // Render the element
                    be.Render(g, blackBrush);
                }
                catch (LDException ex)
                {
                    exceptions.Add(ex);
                }
                catch (Exception ex)
                {
                    // Any other failure is wrapped with the element's LD line, so the faulty
                    // element can be identified.
                    exceptions.Add(LDException.ProcessingError.Invoke("rendering element", be.ToLDString(), ex));
                }
            }

            // Restore graphic state
            g.Restore(state);
            blackBrush.Dispose();

            // This list is separate from ldExceptions; ConvertToBitmap adds it to ldExceptions.
            return exceptions;
        }
    }
}
