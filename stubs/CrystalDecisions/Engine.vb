' Stand-in for the Crystal Reports engine: writes the report's title and rows as a plain PDF.
