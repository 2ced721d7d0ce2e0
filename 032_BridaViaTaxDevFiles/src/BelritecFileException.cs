using System;

namespace BridaVia.TaxDev.Files {
    /// <summary>
    /// Exception class noting information that is otherwise not known
    /// in a "normal" exception.
    /// </summary>
    public class BelritecFileException : Exception {
        /// <summary>
        /// Line in which the exception occured.
        /// </summary>
        public int LineInFile { get; set; }

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="BridaVia.TaxDev.Files.BelritecFileException"/>
        /// class.
        /// </summary>
        public BelritecFileException() : base() { }

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="BridaVia.TaxDev.Files.BelritecFileException"/>
        /// class with a message.
        /// </summary>
        /// <param name="message">
        /// Exception message.
        /// </param>
        public BelritecFileException(string message) : base(message) { }

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="BridaVia.TaxDev.Files.BelritecFileException"/>
        /// class with a message and inner exception.
        /// </summary>
        /// <param name="message">
        /// Exception message.
        /// </param>
        /// <param name="inner">
        /// Raw inner exception data.
        /// </param>
        public BelritecFileException(
            string message,
            Exception inner
        ) : base(message, inner) { }

        /// <summary>
        /// Creates a file exception based on an invalid line format.
        /// </summary>
        /// <returns>The file exception.</returns>
        /// <param name="ext">File extension.</param>
        /// <param name="spec">Line specification.</param>
        /// <param name="val">Invalid line value.</param>
        /// <param name="line">File line in which the exception occurred.</param>
        public static BelritecFileException FromInvalidLineFormat(
            string ext,
            string spec,
            string val,
            string line
        ) {
            // LineInFile is not set here and stays 0 unless the caller assigns it; the line
            // argument is the line's text, placed in the message. Null arguments print as nothing,
            // so an empty value shows as "[]". The brackets make empty or space-padded values
            // visible. Braces inside the values are not read as format items.
            return new BelritecFileException(string.Format(
                "Invalid {0} line format ({1}): [{2}] in [{3}]",
                ext, spec, val, line
            ));
        }

        /// <summary>
        /// Creates a file exception based on an invalid file value.
        /// </summary>
        /// <returns>The file exception.</returns>
        /// <param name="ext">File extension.</param>
        /// <param name="spec">Line specification.</param>
        /// <param name="val">Invalid line value.</param>
        /// <param name="line">File line in which the exception occurred.</param>
        public static BelritecFileException FromInvalidLineValue(
            string ext,
            string spec,
            string val,
            string line
        ) {
            // The message differs from FromInvalidLineFormat only by the word "value" in place of
            // "format", e.g. "Invalid ext line value (spec): [val] in [line]".
            return new BelritecFileException(string.Format(
                "Invalid {0} line value ({1}): [{2}] in [{3}]",
                ext, spec, val, line
            ));
        }

        /// <summary>
        /// Creates a file exception based on an invalid file path.
        /// </summary>
        /// <returns>The file exception.</returns>
        /// <param name="op">File operation.</param>
        /// <param name="val">Invalid file path.</param>
        public static BelritecFileException FromInvalidFilePath(
            string op,
            string val
        ) {
            // No line text or line number applies here, so LineInFile stays 0.
            return new BelritecFileException(string.Format(
                "Invalid file path ({0}): [{1}]",
                op, val
            ));
        }

        /// <summary>
        /// Creates a file exception based on an error processing the file.
        /// </summary>
        /// <returns>The file exception.</returns>
        /// <param name="op">File operation.</param>
        /// <param name="spec">Specification.</param>
        /// <param name="val">Invalid line value.</param>
        /// <param name="ex">Original exception.</param>
        public static BelritecFileException FromProcessingError(
            string op,
            string spec,
            string val,
            Exception ex = null
        ) {
            // The op argument opens the message, e.g. op "Read" gives "Read processing error
            // (spec): [val]". The ex argument becomes InnerException; it is null when omitted.
            return new BelritecFileException(string.Format(
                "{0} processing error ({1}): [{2}]",
                op, spec, val
            ), ex);
        }
    }
}
