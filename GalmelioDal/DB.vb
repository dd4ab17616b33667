' The generated-style data layer.
