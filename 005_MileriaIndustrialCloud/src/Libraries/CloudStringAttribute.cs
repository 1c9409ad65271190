/*
 * Data-annotation validator for the [CloudString] properties: a value passes only if it is a
 * non-empty string that Validator.ValidateString accepts.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace Mileria.IndustrialCloud.Libraries
{
    public class CloudStringAttribute : ValidationAttribute
    {
        protected override ValidationResult? IsValid(object? value, ValidationContext validationContext)
        {
            string? validationStr = value as string;
            // Non-string values also land here, since the as cast yields null for them.
            if ( string.IsNullOrEmpty(validationStr))
            {
                return new ValidationResult("String is null or empty.");
            }
            else if ( !Validator.ValidateString(validationStr))
            {
                return new ValidationResult("Use invalid characters.");
            }

            return ValidationResult.Success;
        }

    }
}
